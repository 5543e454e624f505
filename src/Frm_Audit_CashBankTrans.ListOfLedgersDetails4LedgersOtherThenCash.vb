' Builds an Excel worksheet of voucher lines for each checked ledger in Chk_ListOfLedgers, leaving
' out lines where the selected ledger or its counter ledger contains "cash". For every ledger, the
' name is escaped for XML, and a Ledger Vouchers export request covering 01/04 of gReMinVal to
' 31/03 of gReMaxVal is placed in RequestXML. The reply from Response_TallyRequest is cleaned,
' loaded into an XmlDocument and split into parallel lists that fill DGV_LedVch_Summary. After the
' loop, the grid is copied through the clipboard onto a new sheet named from GFName, then
' formatted, stripped of its date wrapper, sorted and trimmed of the group columns the user did
' not ask for. State passes through form fields such as Ledger, RequestXML, Validation,
' SelectedLedgerName and NoRecord_All, and through the clipboard and Excel's active sheet, so the
' steps must run in the order written.
Imports WINCER_PF.processThread
Imports WINCER_PF
Imports System.Xml
Imports Microsoft.Win32
Imports System.IO
Imports System.Collections.Specialized.BitVector32
Imports System.Collections
Imports System.Web.Script.Serialization
Imports System.Text.RegularExpressions
Imports System.Reflection
Imports Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop
Imports Newtonsoft
Imports Newtonsoft.Json

Partial Public Class Frm_Audit_CashBankTrans
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Expects an open workbook with an active sheet, because each Worksheets.Add call places its
    ''' new sheet after ActiveSheet. The Clipboard calls require the calling thread to be STA, as
    ''' .NET does for all clipboard access.
    ''' </summary>
    Private Sub ListOfLedgersDetails4LedgersOtherThenCash()
        ' Screen updating and alerts are switched off for the whole run. Within this method, only
        ' the no-response handler turns ScreenUpdating back on. The sheet deletions later rely on
        ' DisplayAlerts being False so that Excel shows no confirmation.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            ' Chk_ListOfLedgers is handed to SelectAll before CheckedItems is read. Any exception
            ' from that call is ignored, and the loop then works on whatever items are checked at
            ' that moment.
            SelectAll(Chk_ListOfLedgers)
        Catch ex As Exception
        End Try

        ' Rows and DataSource are cleared before the loop. After the loop, the grid's row count
        ' alone decides between the "No Records Found" sheet and the data sheet.
        DGV_LedVch_Summary.Rows.Clear()
        DGV_LedVch_Summary.DataSource = Nothing
        ' The progress bar is started once for the whole loop. EndProgressBar is called for each
        ' ledger that reaches the message step and on each failure path.
        StartProgressBar1()
        Dim str_Output As String = Nothing
        ' RequestXML is reset once here, not for each ledger. When neither Rb_TallyGateway nor
        ' Rb_Custom is checked, no envelope is built, and Response_TallyRequest is called while
        ' RequestXML is still empty.
        RequestXML = vbNullString
        For Each item As Object In Chk_ListOfLedgers.CheckedItems
            ' Ledger is not declared in this method, so its value outlives each pass. The escaped
            ' text set below is read by the request, the cash filter, the progress message and
            ' NoRecord_All, and it is partly unescaped again at the grid step.
            Ledger = item.ToString
            ' Each check below runs in turn, so every listed character found is replaced. Example:
            ' "R & D" becomes "R &amp; D". Double quotes are sent as &quot;, so the name still
            ' matches its ledger.
            If Ledger.Contains("&") Then
                Try
                    Dim str_Replace As String = Ledger
                    ' The ampersand is replaced first so that the ampersands produced by the later
                    ' &lt;, &gt;, &quot; and numeric replacements are not escaped a second time.
                    ' Moving this step later would turn &lt; into &amp;lt;.
                    Ledger = str_Replace.Replace("&", "&amp;")
                Catch ex As Exception
                End Try
            End If
            ' Example: "A<B>C" becomes "A&lt;B&gt;C". These two need no Contains guard, because
            ' Replace returns the text unchanged when the character is absent.
            Ledger = Ledger.Replace("<", "&lt;").Replace(">", "&gt;")
            If Ledger.Contains("""") Then
                Try
                    Dim str_Replace As String = Ledger
                    Ledger = str_Replace.Replace("""", "&quot;")
                Catch ex As Exception
                End Try
            End If
            ' From here on, each circumflexed letter is replaced by its decimal character
            ' reference, so the letter travels as ASCII text inside the request. Example: "Rôse
            ' Traders" reaches the envelope as "R&#244;se Traders". Every check runs, so a name
            ' holding several such letters has all of them replaced.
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
            ' Ẑ and ẑ take five-digit references because their code points lie beyond the Latin-1
            ' and Latin Extended-A ranges used by the other letters here.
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

            ' SelectedLedgerName receives the escaped name before the request is sent. It is not
            ' updated when Ledger is partly unescaped later in the same pass.
            SelectedLedgerName = Ledger
            Try
                If Rb_TallyGateway.Checked Then
                    ' The period is fixed to an April-to-March span built from two form values.
                    ' With gReMinVal "2022" and gReMaxVal "2023", the report runs from 01/04/2022
                    ' to 31/03/2023. The escaped Ledger text is placed unchanged inside
                    ' LEDGERNAME.
                    RequestXML = "<ENVELOPE>" +
                      "<HEADER>" +
                    "<VERSION>1</VERSION>" +
                    "<TALLYREQUEST>Export</TALLYREQUEST>" +
                    "<TYPE>Data</TYPE>" +
                    "<ID>Ledger Vouchers</ID>" +
                    "</HEADER>" +
                    "<BODY>" +
                    "<DESC>" +
                    "<STATICVARIABLES>" +
                    "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" +
                    "<LEDGERNAME>" + Ledger + "</LEDGERNAME>" +
                    "</STATICVARIABLES>" +
                    "<TDL>" +
                    "<TDLMESSAGE>" +
                    "<REPORT NAME=""Ledger Vouchers"" ISMODIFY=""Yes"">" +
                    "<ADD> SET:ExplodeVNum :""Yes""</ADD>" +
                    "<ADD> SET: ExplodeFlag :""No""</ADD>" +
                    "<ADD> SET: SVFROMDATE :""01/04/" + gReMinVal + """</ADD>" +
                    "<ADD> SET: SVTODATE :""31/03/" + gReMaxVal + """</ADD>" +
                    "<ADD> SET:ExplodeNarrFlag :""No""</ADD>" +
                    "</REPORT>" +
                    "</TDLMESSAGE>" +
                    "</TDL>" +
                    "</DESC>" +
                    "</BODY>" +
                    "</ENVELOPE>"
                ElseIf Rb_Custom.Checked Then
                    ' This branch builds the same envelope text as the Rb_TallyGateway branch,
                    ' with the same ledger and period values.
                    RequestXML = "<ENVELOPE>" +
                    "<HEADER>" +
                    "<VERSION>1</VERSION>" +
                    "<TALLYREQUEST>Export</TALLYREQUEST>" +
                    "<TYPE>Data</TYPE>" +
                    "<ID>Ledger Vouchers</ID>" +
                    "</HEADER>" +
                    "<BODY>" +
                    "<DESC>" +
                    "<STATICVARIABLES>" +
                    "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" +
                    "<LEDGERNAME>" + Ledger + "</LEDGERNAME>" +
                    "</STATICVARIABLES>" +
                    "<TDL>" +
                    "<TDLMESSAGE>" +
                    "<REPORT NAME=""Ledger Vouchers"" ISMODIFY=""Yes"">" +
                    "<ADD> SET:ExplodeVNum :""Yes""</ADD>" +
                    "<ADD> SET: ExplodeFlag :""No""</ADD>" +
                    "<ADD> SET: SVFROMDATE :""01/04/" + gReMinVal + """</ADD>" +
                    "<ADD> SET: SVTODATE :""31/03/" + gReMaxVal + """</ADD>" +
                    "<ADD> SET:ExplodeNarrFlag :""No""</ADD>" +
                    "</REPORT>" +
                    "</TDLMESSAGE>" +
                    "</TDL>" +
                    "</DESC>" +
                    "</BODY>" +
                    "</ENVELOPE>"
                End If
                ' RequestXML is assigned just before Response_TallyRequest is called without
                ' arguments. str_Output is reset first, so a call that throws cannot leave the
                ' previous ledger's reply in place.
                str_Output = Nothing
                str_Output = Response_TallyRequest()
                If Ledger.Contains("&#194;") Then
                    Try
                        Dim str_Replace As String = str_Output
                        str_Output = str_Replace.Replace("?", "Â")
                    Catch ex As Exception
                    End Try
                    Try
                        Dim str_Replace As String = str_Output
                        str_Output = str_Replace.Replace("�", "Â")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#264;") Then
                    Try
                        Dim str_Replace As String = str_Output
                        str_Output = str_Replace.Replace("?", "Ĉ")
                    Catch ex As Exception
                    End Try
                    Try
                        Dim str_Replace As String = str_Output
                        str_Output = str_Replace.Replace("�", "Ĉ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#202;") Then
                    Try
                        Dim str_Replace As String = str_Output
                        str_Output = str_Replace.Replace("?", "Ê")
                    Catch ex As Exception
                    End Try
                    Try
                        Dim str_Replace As String = str_Output
                        str_Output = str_Replace.Replace("�", "Ê")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#284;") Then
                    Try
                        Dim str_Replace As String = str_Output
                        str_Output = str_Replace.Replace("?", "Ĝ")
                    Catch ex As Exception
                    End Try
                    Try
                        Dim str_Replace As String = str_Output
                        str_Output = str_Replace.Replace("�", "Ĝ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#292;") Then
                    Try
                        Dim str_Replace As String = str_Output
                        str_Output = str_Replace.Replace("?", "Ĥ")
                    Catch ex As Exception
                    End Try
                    Try
                        Dim str_Replace As String = str_Output
                        str_Output = str_Replace.Replace("�", "Ĥ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#206;") Then
                    Try
                        Dim str_Replace As String = str_Output
                        str_Output = str_Replace.Replace("?", "Î")
                    Catch ex As Exception
                    End Try
                    Try
                        Dim str_Replace As String = str_Output
                        str_Output = str_Replace.Replace("�", "Î")
                    Catch ex As Exception
                    End Try

                ElseIf Ledger.Contains("&#308;") Then
                    Try
                        Dim str_Replace As String = str_Output
                        str_Output = str_Replace.Replace("?", "Ĵ")
                    Catch ex As Exception
                    End Try
                    Try
                        Dim str_Replace As String = str_Output
                        str_Output = str_Replace.Replace("�", "Ĵ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#212;") Then
                    Try
                        Dim str_Replace As String = str_Output
                        str_Output = str_Replace.Replace("?", "Ô")
                    Catch ex As Exception
                    End Try
                    Try
                        Dim str_Replace As String = str_Output
                        str_Output = str_Replace.Replace("�", "Ô")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#348;") Then
                    Try
                        Dim str_Replace As String = str_Output
                        str_Output = str_Replace.Replace("?", "Ŝ")
                    Catch ex As Exception
                    End Try
                    Try
                        Dim str_Replace As String = str_Output
                        str_Output = str_Replace.Replace("�", "Ŝ")
                    Catch ex As Exception
                    End Try

                ElseIf Ledger.Contains("&#219;") Then
                    Try
                        Dim str_Replace As String = str_Output
                        str_Output = str_Replace.Replace("?", "Û")
                    Catch ex As Exception
                    End Try
                    Try
                        Dim str_Replace As String = str_Output
                        str_Output = str_Replace.Replace("�", "Û")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#372;") Then
                    Try
                        Dim str_Replace As String = str_Output
                        str_Output = str_Replace.Replace("?", "Ŵ")
                    Catch ex As Exception
                    End Try
                    Try
                        Dim str_Replace As String = str_Output
                        str_Output = str_Replace.Replace("�", "Ŵ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#374;") Then
                    Try
                        Dim str_Replace As String = str_Output
                        str_Output = str_Replace.Replace("?", "Ŷ")
                    Catch ex As Exception
                    End Try
                    Try
                        Dim str_Replace As String = str_Output
                        str_Output = str_Replace.Replace("�", "Ŷ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#7824;") Then
                    Try
                        Dim str_Replace As String = str_Output
                        str_Output = str_Replace.Replace("?", "Ẑ")
                    Catch ex As Exception
                    End Try
                    Try
                        Dim str_Replace As String = str_Output
                        str_Output = str_Replace.Replace("�", "Ẑ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#226;") Then
                    Try
                        Dim str_Replace As String = str_Output
                        str_Output = str_Replace.Replace("?", "â")
                    Catch ex As Exception
                    End Try
                    Try
                        Dim str_Replace As String = str_Output
                        str_Output = str_Replace.Replace("�", "â")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#265;") Then
                    Try
                        Dim str_Replace As String = str_Output
                        str_Output = str_Replace.Replace("?", "ĉ")
                    Catch ex As Exception
                    End Try
                    Try
                        Dim str_Replace As String = str_Output
                        str_Output = str_Replace.Replace("�", "ĉ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#234;") Then
                    Try
                        Dim str_Replace As String = str_Output
                        str_Output = str_Replace.Replace("?", "ê")
                    Catch ex As Exception
                    End Try
                    Try
                        Dim str_Replace As String = str_Output
                        str_Output = str_Replace.Replace("�", "ê")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#285;") Then
                    Try
                        Dim str_Replace As String = str_Output
                        str_Output = str_Replace.Replace("?", "ĝ")
                    Catch ex As Exception
                    End Try
                    Try
                        Dim str_Replace As String = str_Output
                        str_Output = str_Replace.Replace("�", "ĝ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#293;") Then
                    Try
                        Dim str_Replace As String = str_Output
                        str_Output = str_Replace.Replace("?", "ĥ")
                    Catch ex As Exception
                    End Try
                    Try
                        Dim str_Replace As String = str_Output
                        str_Output = str_Replace.Replace("�", "ĥ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#238;") Then
                    Try
                        Dim str_Replace As String = str_Output
                        str_Output = str_Replace.Replace("?", "î")
                    Catch ex As Exception
                    End Try
                    Try
                        Dim str_Replace As String = str_Output
                        str_Output = str_Replace.Replace("�", "î")
                    Catch ex As Exception
                    End Try

                ElseIf Ledger.Contains("&#309;") Then
                    Try
                        Dim str_Replace As String = str_Output
                        str_Output = str_Replace.Replace("?", "ĵ")
                    Catch ex As Exception
                    End Try
                    Try
                        Dim str_Replace As String = str_Output
                        str_Output = str_Replace.Replace("�", "ĵ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#244;") Then
                    Try
                        Dim str_Replace As String = str_Output
                        str_Output = str_Replace.Replace("?", "ô")
                    Catch ex As Exception
                    End Try
                    Try
                        Dim str_Replace As String = str_Output
                        str_Output = str_Replace.Replace("�", "ô")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#349;") Then
                    Try
                        Dim str_Replace As String = str_Output
                        str_Output = str_Replace.Replace("?", "ŝ")
                    Catch ex As Exception
                    End Try
                    Try
                        Dim str_Replace As String = str_Output
                        str_Output = str_Replace.Replace("�", "ŝ")
                    Catch ex As Exception
                    End Try

                ElseIf Ledger.Contains("&#251;") Then
                    Try
                        Dim str_Replace As String = str_Output
                        str_Output = str_Replace.Replace("?", "û")
                    Catch ex As Exception
                    End Try
                    Try
                        Dim str_Replace As String = str_Output
                        str_Output = str_Replace.Replace("�", "û")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#373;") Then
                    Try
                        Dim str_Replace As String = str_Output
                        str_Output = str_Replace.Replace("?", "ŵ")
                    Catch ex As Exception
                    End Try
                    Try
                        Dim str_Replace As String = str_Output
                        str_Output = str_Replace.Replace("�", "ŵ")
                    Catch ex As Exception
                    End Try

                ElseIf Ledger.Contains("&#375;") Then
                    Try
                        Dim str_Replace As String = str_Output
                        str_Output = str_Replace.Replace("?", "ŷ")
                    Catch ex As Exception
                    End Try
                    Try
                        Dim str_Replace As String = str_Output
                        str_Output = str_Replace.Replace("�", "ŷ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#7825;") Then
                    Try
                        Dim str_Replace As String = str_Output
                        str_Output = str_Replace.Replace("?", "ẑ")
                    Catch ex As Exception
                    End Try
                    Try
                        Dim str_Replace As String = str_Output
                        str_Output = str_Replace.Replace("�", "ẑ")
                    Catch ex As Exception
                    End Try
                Else
                    Dim str_Replace As String = str_Output
                    str_Output = str_Replace.Replace("?", "")
                End If
                ' An empty envelope means the ledger returned nothing. Validation is set to "Yes",
                ' and Continue For moves to the next ledger without adding rows or calling
                ' HttpReplace. Validation is a shared field, so the value left by the last ledger
                ' lasts until it is set to "No" before the data sheet is built.
                If str_Output.Contains("<ENVELOPE></ENVELOPE>") Then
                    Validation = "Yes"
                    Continue For
                Else
                    Validation = "No"

                    Try
                        ' HttpReplace is called here and again right after this Try block, so a
                        ' ledger with a non-empty reply passes through it twice. Its failures are
                        ' ignored both times.
                        HttpReplace()
                    Catch ex As Exception
                    End Try
                End If
            Catch ex As Exception
                ' Reached when the call, or an unguarded step after it, throws, for example on a
                ' Nothing reply. The message is shown once for each such ledger and the loop
                ' carries on. In these cases str_Output is Nothing, so the empty check below skips
                ' the ledger. ScreenUpdating stays on from here for the rest of the run.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("No response received from Tally", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                EndProgressBar()
            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
            Dim Request_XmlFormat As String = Nothing
            ' The RichTextBox text is overwritten on the next line. Only the response reaches the
            ' clipboard. Clipboard.SetText rejects null or empty text and has no Try here, so a
            ' ledger without a response is skipped.
            If String.IsNullOrEmpty(str_Output) Then
                Continue For
            End If
            Request_XmlFormat = RTxt_XML.Text
            Request_XmlFormat = str_Output
            Clipboard.SetText(Request_XmlFormat)

            Dim oWB As Object
            ' Worksheets.Add takes Before, After, Count and Type in that order, so the new sheet
            ' goes right after the active sheet and becomes the active one. It is removed again by
            ' the ActiveSheet.Delete below, which runs while this sheet is still active.
            oWB = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(Missing.Value,
                                       Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name),
                                       Missing.Value,
                                       Missing.Value)
            Try
                ' Line breaks become spaces, not nothing, so the tag strings matched below must
                ' include that spacing. A reply with CR LF between two tags ends up with two
                ' spaces there.
                Request_XmlFormat = Request_XmlFormat.Replace(vbCr, " ")
            Catch ex As Exception
            End Try
            Try
                Request_XmlFormat = Request_XmlFormat.Replace(vbLf, " ")
            Catch ex As Exception
            End Try
            Try
                ' Empty DSPVCHDATE elements are dropped before parsing. The row loop further down
                ' runs once per remaining DSPVCHDATE node, so each element removed here means one
                ' row fewer, while the other lists are not shortened.
                If Request_XmlFormat.Contains("<DSPVCHDATE></DSPVCHDATE>") Then
                    Request_XmlFormat = Request_XmlFormat.Replace("<DSPVCHDATE></DSPVCHDATE>", "")
                End If
                If Request_XmlFormat.Contains("</DSPVCHCRAMT>") Then
                    ' An empty VCHLEDNARREXPLOSION element is appended after every DSPVCHCRAMT
                    ' closing tag, so each credit amount is followed by at least one such element.
                    Request_XmlFormat = Request_XmlFormat.Replace("</DSPVCHCRAMT>", "</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>")
                End If
                ' Undoes the insert where the reply already had its own VCHLEDNARREXPLOSION after
                ' exactly six spaces. Example: "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>" first
                ' becomes "</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>
                ' <VCHLEDNARREXPLOSION>" and is restored here. Any other spacing keeps both
                ' elements.
                If Request_XmlFormat.Contains("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>") Then
                    Request_XmlFormat = Request_XmlFormat.Replace("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>", "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>")
                End If
            Catch ex As Exception
            End Try
            str_Output = Request_XmlFormat

            Try
                ' Every double quote is removed and the ends are trimmed. Attribute values lose
                ' their quotes too, so a tag such as <X A="1"> becomes <X A=1>, which XmlDocument
                ' rejects. Such replies are loaded through the file fallback below.
                str_Output = str_Output.Replace(ControlChars.Quote, "").Trim
            Catch ex As Exception
            End Try
            Try
                ' The reply placed on the clipboard earlier is cleared before parsing, and any
                ' failure here is ignored.
                Clipboard.Clear()
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' With DisplayAlerts set to False again, Excel deletes the sheet added above
                ' without a prompt, so the workbook does not keep a sheet per ledger.
                Globals.ThisAddIn.Application.ActiveSheet.Delete
            Catch ex As Exception
            End Try
            ' The progress bar started before the loop is ended here for every ledger that reaches
            ' this point, just before the per-ledger message appears.
            EndProgressBar()
            ' Shown once per ledger with the escaped name, for example "R &amp; D".
            processThread.Show("Extracting " + Ledger + " Transactions...Please wait...")
            ' Comparing with vbNullString is also True for an empty string. Text left empty by the
            ' quote removal and trimming therefore skips the entity clean-up.
            If str_Output = vbNullString Then
                EndProgressBar()
            Else
                Try
                    Dim input As String = str_Output
                    ' Encoded line breaks and &quot; entities are removed rather than decoded. For
                    ' example, "A&#13;&#10;B" becomes "AB".
                    Dim replacements As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    Dim result As String = replacements.Replace(input, "")
                    str_Output = result
                Catch ex As Exception
                End Try
            End If
            Try
                ' ChrW(5) is a control character that XML 1.0 does not allow, even as a reference.
                ' Each one becomes a space before loading, because left in place it would make
                ' doc.Load throw.
                str_Output = str_Output.Replace(ChrW(5), " ")
            Catch ex As Exception
            End Try
            Try
                Dim doc As New XmlDocument
                Try
                    ' The cleaned text is parsed from memory first. If that throws, GetNewXMLFile
                    ' receives the same text and the document is loaded from test_Db.XML under
                    ' pfFolderPath. If that load also throws, the outer handler adds the ledger to
                    ' NoRecord_All and no rows are added for it.
                    doc.Load(New StringReader(str_Output))
                Catch ex As Exception

                    GetNewXMLFile(str_Output)
                    doc.Load(pfFolderPath + "\WINCER\T_CAAT\test_Db.XML")
                End Try
                Try
                    str_Output = str_Output.Replace("&amp:", "&")
                Catch ex As Exception
                End Try
                ' Selecting "/ENVELOPE" returns the root element when it is named ENVELOPE and
                ' nothing otherwise. The loop below therefore runs at most once, and a root with
                ' any other name yields no rows and no error.
                Dim Flnd_UserITem_hdacnt As XmlNodeList = doc.DocumentElement().SelectNodes("/ENVELOPE")
                Dim X_DspVchDate_Val As String = Nothing
                ' The six ArrayLists are parallel: position i in each holds one field of the i-th
                ' voucher line. The grid step reads them by that shared index. They are created
                ' once per ledger, outside the ENVELOPE loop.
                Dim X_DspVchDate As New ArrayList
                Dim X_DspVchLedger As String = Nothing
                Dim X_DspVchLed As New ArrayList
                Dim X_DspVchTyp As String = Nothing
                Dim X_DspVchTyp_Val As New ArrayList
                Dim X_DspVch_No As String = Nothing
                Dim X_DspVchNo_Val As New ArrayList
                Dim X_DspVchD_DrAmt As String = Nothing
                Dim X_DspVchD_DrAmt_Val As New ArrayList
                Dim X_DspVchD_CrAmt As String = Nothing
                Dim X_DspVchD_CrAmt_Val As New ArrayList
                Dim item_USERITEM_XML As XmlNode
                For Each item_USERITEM_XML In Flnd_UserITem_hdacnt
                    Dim i As Integer = 0
                    ' These relative paths select only direct children of ENVELOPE, in document
                    ' order; elements nested deeper are not picked up.
                    Dim X_DspVchDate_nde As XmlNodeList = item_USERITEM_XML.SelectNodes("DSPVCHDATE")
                    Dim X_DspVchLed_nde As XmlNodeList = item_USERITEM_XML.SelectNodes("DSPVCHLEDACCOUNT")
                    Dim X_DspVchTyp_nde As XmlNodeList = item_USERITEM_XML.SelectNodes("DSPVCHTYPE")
                    Dim X_DspVchNo_nde As XmlNodeList = item_USERITEM_XML.SelectNodes("DSPEXPLVCHNUMBER")
                    Dim X_DspVchDrAmt_nde As XmlNodeList = item_USERITEM_XML.SelectNodes("DSPVCHDRAMT")
                    Dim X_DspVchCrAmt_nde As XmlNodeList = item_USERITEM_XML.SelectNodes("DSPVCHCRAMT")
                    Dim item_X_DspVchDate_nde As XmlNode
                    For Each item_X_DspVchDate_nde In X_DspVchDate_nde
                        Try
                            X_DspVchDate_Val = item_X_DspVchDate_nde.InnerText
                            ' The date is stored as the text CDate('...') and is not parsed. The
                            ' wrapper is stripped from column A of the sheet after pasting.
                            ' Example: "1-Apr-2023" is kept as "CDate('1-Apr-2023')" until then.
                            X_DspVchDate_Val = "CDate('" + X_DspVchDate_Val + "')"
                            X_DspVchDate.Add(X_DspVchDate_Val)
                        Catch ex As Exception
                        End Try
                    Next item_X_DspVchDate_nde
                    Dim item_X_DspVchLed_nde As XmlNode
                    For Each item_X_DspVchLed_nde In X_DspVchLed_nde
                        Try
                            X_DspVchLedger = item_X_DspVchLed_nde.InnerText
                            X_DspVchLed.Add(X_DspVchLedger)
                        Catch ex As Exception
                        End Try
                    Next item_X_DspVchLed_nde

                    Dim item_X_DspVchTyp_nde As XmlNode
                    For Each item_X_DspVchTyp_nde In X_DspVchTyp_nde
                        Try
                            ' In Visual Basic, a String compared with Nothing also equals the
                            ' empty string. An empty DSPVCHTYPE therefore becomes "-", and each
                            ' node still adds exactly one item, keeping this list aligned with the
                            ' dates.
                            If Not item_X_DspVchTyp_nde.InnerText = Nothing Then
                                X_DspVchTyp = item_X_DspVchTyp_nde.InnerText
                            Else
                                X_DspVchTyp = "-"
                            End If
                            X_DspVchTyp_Val.Add(X_DspVchTyp)
                        Catch ex As Exception
                        End Try
                    Next item_X_DspVchTyp_nde
                    Dim item_X_DspVchNo_nde As XmlNode
                    For Each item_X_DspVchNo_nde In X_DspVchNo_nde
                        Try
                            ' An empty voucher number is stored as "-" directly, without the
                            ' trimming below.
                            If Not item_X_DspVchNo_nde.InnerText = Nothing Then
                                X_DspVch_No = item_X_DspVchNo_nde.InnerText
                                ' Trims, drops the first six characters, then trims and drops the
                                ' last one. Example: "123456789)" becomes "789)" and then "789".
                                ' The final Remove uses the trimmed length. Text shorter than six
                                ' characters throws here. Such a voucher then adds "-" to
                                ' X_DspVchNo_Val, so later numbers keep their rows.
                                X_DspVch_No = X_DspVch_No.Trim.Remove(0, 6)
                                X_DspVch_No = X_DspVch_No.Trim.Remove(X_DspVch_No.Trim.Length - 1)
                            Else
                                X_DspVch_No = "-"
                            End If
                            X_DspVchNo_Val.Add(X_DspVch_No)
                        Catch ex As Exception
                            X_DspVchNo_Val.Add("-")
                        End Try
                    Next item_X_DspVchNo_nde

                    Dim item_X_DspVchDrAmt_nde As XmlNode
                    For Each item_X_DspVchDrAmt_nde In X_DspVchDrAmt_nde
                        Try
                            X_DspVchD_DrAmt = item_X_DspVchDrAmt_nde.InnerText
                            ' Every minus sign is removed from the debit text, so "-1,500.00" is
                            ' stored as "1,500.00". Credit amounts below keep their text exactly
                            ' as received.
                            X_DspVchD_DrAmt = X_DspVchD_DrAmt.Replace("-", "")
                            X_DspVchD_DrAmt_Val.Add(X_DspVchD_DrAmt)
                        Catch ex As Exception
                        End Try
                    Next item_X_DspVchDrAmt_nde
                    Dim item_X_DspVchCrAmt_nde As XmlNode
                    For Each item_X_DspVchCrAmt_nde In X_DspVchCrAmt_nde
                        Try
                            X_DspVchD_CrAmt = item_X_DspVchCrAmt_nde.InnerText
                            X_DspVchD_CrAmt_Val.Add(X_DspVchD_CrAmt)
                        Catch ex As Exception
                        End Try
                    Next item_X_DspVchCrAmt_nde

                    ' Rows are driven by the number of DSPVCHDATE nodes. X_DspVchLed(i) is read
                    ' outside any inner Try, so a reply with fewer DSPVCHLEDACCOUNT nodes than
                    ' dates ends this ledger through the outer handler, which records it in
                    ' NoRecord_All; rows already added for that ledger stay in the grid. The other
                    ' lists are read inside Try blocks, so a missing item only leaves its cell
                    ' empty.
                    For i = 0 To X_DspVchDate_nde.Count - 1
                        Dim Dsp_LedName As String
                        Dsp_LedName = LCase(Ledger)
                        Dim Dsp_LedCode As String
                        Dsp_LedCode = LCase(X_DspVchLed(i).ToString)

                        ' A line is skipped when the selected ledger or its counter ledger
                        ' contains "cash" anywhere, in any letter case. For example, "Petty Cash"
                        ' and "Cashew Purchases" are both left out.
                        If Dsp_LedName.Contains("cash") Or Dsp_LedCode.Contains("cash") Then
                            Continue For
                        End If

                        ' Cells 0 to 6 receive date, selected ledger, counter ledger, type,
                        ' number, debit and credit. After the paste, these become sheet columns A
                        ' to G, which the alignment, style and sort steps address by letter.
                        DGV_LedVch_Summary.Rows.Add()
                        Try
                            DGV_LedVch_Summary.Rows.Item(DGV_LedVch_Summary.RowCount - 1).Cells(0).Value = X_DspVchDate.Item(i)
                        Catch ex As Exception
                        End Try
                        Try
                            ' Ledger itself is changed, so NoRecord_All and the next progress
                            ' message see the unescaped name. Numeric entities such as &#194;
                            ' remain in the shown name.
                            Ledger = Ledger.Replace("&amp;", "&").Replace("&quot;", Chr(34))
                            DGV_LedVch_Summary.Rows.Item(DGV_LedVch_Summary.RowCount - 1).Cells(1).Value = Ledger
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_LedVch_Summary.Rows.Item(DGV_LedVch_Summary.RowCount - 1).Cells(2).Value = X_DspVchLed.Item(i)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_LedVch_Summary.Rows.Item(DGV_LedVch_Summary.RowCount - 1).Cells(3).Value = X_DspVchTyp_Val.Item(i)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_LedVch_Summary.Rows.Item(DGV_LedVch_Summary.RowCount - 1).Cells(4).Value = X_DspVchNo_Val.Item(i)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_LedVch_Summary.Rows.Item(DGV_LedVch_Summary.RowCount - 1).Cells(5).Value = X_DspVchD_DrAmt_Val.Item(i)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_LedVch_Summary.Rows.Item(DGV_LedVch_Summary.RowCount - 1).Cells(6).Value = X_DspVchD_CrAmt_Val.Item(i)
                        Catch ex As Exception
                        End Try
                    Next i
                Next item_USERITEM_XML
            Catch ex As Exception
                ' Any failure from parsing to row filling lands here. The ledger is recorded in
                ' NoRecord_All with its current text: the unescaped form if at least one row was
                ' written for it, otherwise the escaped form.
                NoRecord_All.Add(Ledger)
                EndProgressBar()
            End Try
        Next item

        ' With no rows from any ledger, one sheet is added after the active sheet and named "Vch_"
        ' plus the text ListOfSheetNames returns for GFName. A rename that Excel refuses, such as
        ' a name over its length limit, is ignored, and the sheet keeps its default name.
        If DGV_LedVch_Summary.RowCount = 0 Then
            EndProgressBar()
            Dim oWB As Object
            oWB = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(Missing.Value,
                                       Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name),
                                       Missing.Value,
                                       Missing.Value)
            Dim File As String = GFName
            Try
                SheetFileName = ListOfSheetNames(File)
                Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" + SheetFileName
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").select()
            ' FormulaR1C1 writes the plain text "No Records Found" into A1, which is then made
            ' bold. Exit Sub ends the run here, so none of the formatting or file clean-up below
            ' happens on this path.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").select()
            Globals.ThisAddIn.Application.Selection.Font.Bold = True
            Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
            Exit Sub
        Else
            ' Validation is forced to "No" before the data sheet is built, whatever value the last
            ' ledger left in it.
            Validation = "No"
            Dim oWB As Object
            oWB = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(Missing.Value,
                                       Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name),
                                       Missing.Value,
                                       Missing.Value)
            Dim File As String = GFName
            Try
                SheetFileName = ListOfSheetNames(File)
                Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" + SheetFileName
            Catch ex As Exception
            End Try
            Try
                ' Delimiters is called after the sheet is renamed and before anything is written
                ' to it; its failures are ignored.
                Delimiters()
            Catch ex As Exception
            End Try
            Dim ColumnName As String
            Dim j As Integer = 0
            ' Row 1 takes the grid's HeaderText values, one per column, so grid column j lands in
            ' sheet column j + 1.
            For j = 0 To DGV_LedVch_Summary.Columns.Count - 1
                ColumnName = DGV_LedVch_Summary.Columns(j).HeaderText.ToString
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1) = ColumnName
            Next
            Dim xlSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = Missing.Value
            With xlSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True
                ' Rows are copied without header text because row 1 already holds the headers.
                ' GetClipboardContent gives the selected cells as tab-separated lines, which are
                ' put on the clipboard as Unicode text and pasted into a range starting at A2.
                ' Example: with 7 columns and 250 rows, the range ends at row 251, in the column
                ' ConvertToLetter returns for 7.
                DGV_LedVch_Summary.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_LedVch_Summary.SelectAll()
                Dim clipString As String = TryCast(DGV_LedVch_Summary.GetClipboardContent().GetData(
                    DataFormats.UnicodeText), String)
                Clipboard.SetText(clipString, TextDataFormat.UnicodeText)
                .Range("A2:" & ConvertToLetter(DGV_LedVch_Summary.ColumnCount) & (DGV_LedVch_Summary.RowCount + 1), misValue).Select()
                .Paste()
                ' The clipboard is cleared right after the paste, so the grid text does not stay
                ' on it.
                Clipboard.Clear()
            End With
            ' releaseObject1 receives the late-bound sheet reference once pasting is done. The
            ' sheet itself stays active and is formatted through ActiveSheet from here on.
            releaseObject1(xlSheet)

            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            ' Selecting row 2 before setting FreezePanes freezes everything above it, so the
            ' header row stays visible while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            Dim J2 As Object
            ' Columns wider than 80 after AutoFit are narrowed to 80 and set to wrap text.
            ' Example: a column AutoFit makes 120 wide becomes 80 wide with wrapping, while one at
            ' 40 is left alone. The count comes from UsedRange, so every used column is checked.
            For J2 = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, J2 + 1).entirecolumn.select
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, J2 + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, J2 + 1).select
            Next J2
            FreezeHeaderRow()
            If DGV_LedVch_Summary.RowCount = 0 Or Validation = "Yes" Then
                Exit Sub
            Else
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select
                ' The CDate(' prefix and the ') suffix added during parsing are removed in column
                ' A only, by partial, case-insensitive replacement. Example: "CDate('1-Apr-2023')"
                ' becomes "1-Apr-2023".
                Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Try
                    ' HormoniseColName runs after the date text is restored and before alignment.
                    ' Any failure is ignored, so the formatting below still runs.
                    HormoniseColName()
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Try
                    ' Whole columns are aligned by group: A right, B to D left, E to G right. Each
                    ' group is selected in row 2 and then widened to EntireColumn, so the setting
                    ' covers the full columns.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B2:D2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Range("E2:G2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Catch ex As Exception
                End Try
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").EntireColumn.Select()
                    ' Columns F and G, where the paste put grid cells 5 and 6, get Excel's
                    ' built-in Comma style.
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception
                End Try
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                    ' Row 1 is set to left alignment here, replacing the centring applied to it
                    ' earlier.
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Catch ex As Exception
                End Try
                Try
                    ' Whole rows with a blank column D cell inside the used range are deleted.
                    ' When no such cell exists, SpecialCells throws, and the empty Catch leaves
                    ' the sheet unchanged.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("D").SpecialCells(Excel.XlCellType.xlCellTypeBlanks).EntireRow.Delete()
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Catch ex As Exception
                End Try
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    ' The sort is configured on the sheet named LedgerName1, while its keys and
                    ' range come from Application.Range, which refers to the active sheet. If no
                    ' sheet has that name, the lookup throws and no sorting happens. The keys
                    ' apply in the order A, D, E, all ascending, over the whole sheet with row 1
                    ' treated as a header.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Clear()
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("A2:A1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("D2:D1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("E2:E1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
                    With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort
                        .SetRange(Globals.ThisAddIn.Application.Range("A1:XFD1048576"))
                        .Header = Excel.XlYesNoGuess.xlYes
                        .MatchCase = False
                        .Orientation = Excel.Constants.xlBoth
                        .SortMethod = Excel.XlSortMethod.xlPinYin
                        .Apply()
                    End With
                Catch ex As Exception
                End Try
                Try
                    ' When either box is checked, ActShtName is set to the data sheet's name
                    ' immediately before AddingParentAndPrimaryGroup is called.
                    If Chk_Parent.Checked = True Or Chk_PrimaryGroup.Checked = True Then
                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        Globals.ThisAddIn.Application.ScreenUpdating = False
                        ActShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                        AddingParentAndPrimaryGroup()
                    End If
                Catch ex As Exception
                End Try
                ' When Chk_PrimaryGroup is unchecked, its two header columns are found in row 1 by
                ' whole-cell, case-insensitive match and deleted, with the Corr form searched
                ' first. When a header is absent, Find returns Nothing, the Select on it throws,
                ' and the empty Catch skips that deletion. The column passed to Delete is built
                ' from the text REMOVEALPHA returns for the found cell's Address.
                If Chk_PrimaryGroup.Checked = False Then
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                        Globals.ThisAddIn.Application.Selection.Find(What:="CorrLN_PrimaryGroup", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlWhole, _
                        SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select
                        Dim Add As String = Globals.ThisAddIn.Application.Selection.Address
                        Add = REMOVEALPHA(Add)
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(Add & ":" & Add & "").Delete()
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Catch ex As Exception
                    End Try
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                        Globals.ThisAddIn.Application.Selection.Find(What:="LN_PrimaryGroup", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlWhole, _
                         SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select
                        Dim Add As String = Globals.ThisAddIn.Application.Selection.Address
                        Add = REMOVEALPHA(Add)
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(Add & ":" & Add & "").Delete()
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Catch ex As Exception
                    End Try
                End If
                ' The same lookup and deletion runs for the CorrLN_Parent and LN_Parent headers
                ' when Chk_Parent is unchecked. Each search starts again from row 1 after the
                ' previous deletion, so columns shifted left are found in their new place.
                If Chk_Parent.Checked = False Then
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                        Globals.ThisAddIn.Application.Selection.Find(What:="CorrLN_Parent", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlWhole, _
                        SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select
                        Dim Add As String = Globals.ThisAddIn.Application.Selection.Address
                        Add = REMOVEALPHA(Add)
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(Add & ":" & Add & "").Delete()
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Catch ex As Exception
                    End Try
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                        Globals.ThisAddIn.Application.Selection.Find(What:="LN_Parent", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlWhole, _
                        SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select
                        Dim Add As String = Globals.ThisAddIn.Application.Selection.Address
                        Add = REMOVEALPHA(Add)
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(Add & ":" & Add & "").Delete()
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Catch ex As Exception
                    End Try
                End If
                Try
                    ' AutoFilter is applied from A1 after all column deletions, so it covers only
                    ' the columns that remain.
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.AutoFilter
                Catch ex As Exception
                End Try
                Try
                    ' The fallback file test_Db.XML under pfFolderPath is deleted if present. This
                    ' happens only on this path, so the no-record path and any run that ends in an
                    ' exception leave the file in place.
                    If System.IO.File.Exists(pfFolderPath + "\WINCER\T_CAAT\test_Db.XML") = True Then
                        System.IO.File.Delete(pfFolderPath + "\WINCER\T_CAAT\test_Db.XML")
                    End If
                Catch ex As Exception
                End Try
            End If
        End If
    End Sub

End Class
