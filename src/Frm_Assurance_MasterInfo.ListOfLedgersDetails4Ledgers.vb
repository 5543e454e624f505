' Builds one Excel worksheet of voucher lines for every ledger checked in Chk_ListOfLedgers. For
' each ledger the name is escaped and placed in an XML request held in the RequestXML field.
' Response_TallyRequest then returns the answer as text, which is repaired, cleaned and parsed
' into six parallel lists whose items become rows of DGV_LedVch_Summary. After the loop the grid
' is pasted through the clipboard into a new Vch_ sheet, or a No Records Found sheet is made when
' the grid is empty. The pasted sheet then has its date wrappers stripped, blank-type rows deleted
' and rows sorted; AddingParentAndPrimaryGroup runs when a group box is checked, and header-named
' group columns are removed for unchecked boxes. Form fields such as Ledger, Validation,
' NoRecord_All, ActShtName and ShtArrangement carry state between these steps and the helpers they
' call.
Imports System.Diagnostics
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports System.Windows.Forms.VisualStyles
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Xml
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_Assurance_MasterInfo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fetches voucher transactions for every checked ledger and collects them in
    ''' DGV_LedVch_Summary. It then writes them to a new Vch_ sheet, or writes a No Records Found
    ''' sheet when nothing came back. Ledgers whose response fails to parse are added to
    ''' NoRecord_All.
    ''' </summary>
    Private Sub ListOfLedgersDetails4Ledgers()
        ' Screen updating is switched off before the many Select calls below, so Excel does not
        ' redraw after each one. Within this method only the no-response catch inside the loop
        ' switches it back on.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' Alerts stay off so the sheet deletions below do not prompt.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            ' Errors from SelectAll are ignored, and the loop then works on whichever items are
            ' checked in Chk_ListOfLedgers at that moment. With no checked item the loop body
            ' never runs, and the grid stays as it is cleared just below.
            SelectAll(Chk_ListOfLedgers)
        Catch ex As Exception

        End Try

        ' The grid is cleared once, before the loop, so rows from all checked ledgers accumulate
        ' in it.
        DGV_LedVch_Summary.Rows.Clear()
        ' Rows are added one at a time with Rows.Add further down, and a DataGridView allows that
        ' only while it has no DataSource, so the binding is dropped here.
        DGV_LedVch_Summary.DataSource = Nothing

        ' The progress display opened here is closed by EndProgressBar at several points,
        ' including once for each ledger inside the loop and again after the sheet is built.
        StartProgressBar1()

        ' Declared outside the loop, so this one variable carries each ledger's response through
        ' every stage, from the raw answer to the text that is parsed. It is reset before each
        ' request.
        Dim ResponseXML As String = Nothing

        RequestXML = Nothing
        ' Ledger and SelectedLedgerName are form fields, not locals, so after the loop they still
        ' hold the last ledger's values for any other method that reads them. Ledger is changed in
        ' place several times: it is escaped for the request here, and later only its &amp; is
        ' undone for the grid, so its form depends on how far the current ledger got.
        For Each SelectedItem In Chk_ListOfLedgers.CheckedItems
            Ledger = SelectedItem.ToString

            ' Each check below runs in turn, so every listed character found is replaced. The
            ' ledger name is placed as text inside the XML request, so a bare & would make the
            ' request malformed.
            If Ledger.Contains("&") Then
                Try
                    ' The ampersand must be escaped before the letters below, because those
                    ' replacements insert text starting with &. Example: "Pâte & Co" becomes "Pâte
                    ' &amp; Co" here and "P&#226;te &amp; Co" after the small â check. Done in the
                    ' other order, the reference would turn into "&amp;#226;" and no longer match
                    ' the response branches.
                    Ledger = Ledger.Replace("&", "&amp;")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains(""""c) Then
                Try
                    ' Double quotes are dropped rather than escaped. The request, and later column
                    ' B of the sheet, therefore carry the name without them, so a ledger with
                    ' quotes around a word is sent as the bare word.
                    Ledger = Ledger.Replace("""", "")
                Catch ex As Exception

                End Try
            End If
            ' From here each capital and then each small letter with a circumflex from this fixed
            ' list becomes its decimal character reference. Letters outside the list, such as é or
            ' ü, are left as they are. The references chosen here are exactly the strings that the
            ' response branches look for after the request returns.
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
            ' The small letters are checked separately from the capitals, so a name holding both Â
            ' and â has both replaced, each with its own reference.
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

            ' SelectedLedgerName receives the escaped form, for example "P&#226;te &amp; Co", not
            ' the text shown in the checklist.
            SelectedLedgerName = Ledger
            Try
                ' The 01/04/ and 31/03/ prefixes make gReMinVal the year part of the period start
                ' and gReMaxVal the year part of its end, written day/month/year. The request
                ' therefore asks for vouchers from the start of April in the first year through
                ' the end of March in the second. Both values are inserted as they stand, with no
                ' check.
                If Rb_TallyGateway.Checked = True Then
                    ' Both options build the same request. If neither is checked, RequestXML keeps
                    ' its value from the previous ledger, or Nothing on the first.
                    RequestXML = "<ENVELOPE>" &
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
                                 "<ADD> SET: SVFROMDATE :""01/04/" & gReMinVal & """</ADD>" &
                                 "<ADD> SET: SVTODATE :""31/03/" & gReMaxVal & """</ADD>" &
                                 "<ADD> SET:ExplodeNarrFlag :""No""</ADD>" &
                                 "</REPORT>" &
                                 "</TDLMESSAGE>" &
                                 "</TDL>" &
                                 "</DESC>" &
                                 "</BODY>" &
                                 "</ENVELOPE>"
                ElseIf Rb_Custom.Checked = True Then

                    RequestXML = "<ENVELOPE>" &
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
                                 "<ADD> SET: SVFROMDATE :""01/04/" & gReMinVal & """</ADD>" &
                                 "<ADD> SET: SVTODATE :""31/03/" & gReMaxVal & """</ADD>" &
                                 "<ADD> SET:ExplodeNarrFlag :""No""</ADD>" &
                                 "</REPORT>" &
                                 "</TDLMESSAGE>" &
                                 "</TDL>" &
                                 "</DESC>" &
                                 "</BODY>" &
                                 "</ENVELOPE>"
                End If

                ' Cleared first, so that if Response_TallyRequest throws, ResponseXML does not
                ' still hold the previous ledger's response.
                ResponseXML = Nothing
                ' Response_TallyRequest takes no arguments. RequestXML must be set before this
                ' call.
                ResponseXML = Response_TallyRequest()

                ' The check runs on the escaped name, so a name escaped only for & never matches
                ' here and falls through to the final branch. Once a letter matches, every ? and
                ' every U+FFFD in the whole response is replaced with that letter, not only those
                ' inside the ledger name.
                If Ledger.Contains("&#194;") Then
                    ' Only the first matching branch runs, in the same order as the escaping list.
                    ' A name holding both Â and â therefore has every replacement character
                    ' restored as Â. Example: for "P&#226;te" the small â branch runs, and a
                    ' response containing "P?te", or U+FFFD in that place, reads "Pâte" after this
                    ' step. A question mark elsewhere in the response also becomes â.
                    Try
                        ResponseXML = ResponseXML.Replace("?", "Â")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXML = ResponseXML.Replace("�", "Â")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#264;") Then
                    Try
                        ResponseXML = ResponseXML.Replace("?", "Ĉ")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXML = ResponseXML.Replace("�", "Ĉ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#202;") Then
                    Try
                        ResponseXML = ResponseXML.Replace("?", "Ê")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXML = ResponseXML.Replace("�", "Ê")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#284;") Then
                    Try
                        ResponseXML = ResponseXML.Replace("?", "Ĝ")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXML = ResponseXML.Replace("�", "Ĝ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#292;") Then
                    Try
                        ResponseXML = ResponseXML.Replace("?", "Ĥ")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXML = ResponseXML.Replace("�", "Ĥ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#206;") Then
                    Try
                        ResponseXML = ResponseXML.Replace("?", "Î")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXML = ResponseXML.Replace("�", "Î")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#308;") Then
                    Try
                        ResponseXML = ResponseXML.Replace("?", "Ĵ")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXML = ResponseXML.Replace("�", "Ĵ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#212;") Then
                    Try
                        ResponseXML = ResponseXML.Replace("?", "Ô")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXML = ResponseXML.Replace("�", "Ô")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#348;") Then
                    Try
                        ResponseXML = ResponseXML.Replace("?", "Ŝ")
                    Catch ex As Exception

                    End Try

                    Try
                        ResponseXML = ResponseXML.Replace("�", "Ŝ")
                    Catch ex As Exception

                    End Try

                ElseIf Ledger.Contains("&#219;") Then
                    Try
                        ResponseXML = ResponseXML.Replace("?", "Û")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXML = ResponseXML.Replace("�", "Û")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#372;") Then
                    Try
                        ResponseXML = ResponseXML.Replace("?", "Ŵ")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXML = ResponseXML.Replace("�", "Ŵ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#374;") Then
                    Try
                        ResponseXML = ResponseXML.Replace("?", "Ŷ")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXML = ResponseXML.Replace("�", "Ŷ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#7824;") Then
                    Try
                        ResponseXML = ResponseXML.Replace("?", "Ẑ")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXML = ResponseXML.Replace("�", "Ẑ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#226;") Then
                    Try
                        ResponseXML = ResponseXML.Replace("?", "â")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXML = ResponseXML.Replace("�", "â")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#265;") Then
                    Try
                        ResponseXML = ResponseXML.Replace("?", "ĉ")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXML = ResponseXML.Replace("�", "ĉ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#234;") Then
                    Try
                        ResponseXML = ResponseXML.Replace("?", "ê")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXML = ResponseXML.Replace("�", "ê")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#285;") Then
                    Try
                        ResponseXML = ResponseXML.Replace("?", "ĝ")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXML = ResponseXML.Replace("�", "ĝ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#293;") Then
                    Try
                        ResponseXML = ResponseXML.Replace("?", "ĥ")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXML = ResponseXML.Replace("�", "ĥ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#238;") Then
                    Try
                        ResponseXML = ResponseXML.Replace("?", "î")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXML = ResponseXML.Replace("�", "î")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#309;") Then
                    Try
                        ResponseXML = ResponseXML.Replace("?", "ĵ")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXML = ResponseXML.Replace("�", "ĵ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#244;") Then
                    Try
                        ResponseXML = ResponseXML.Replace("?", "ô")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXML = ResponseXML.Replace("�", "ô")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#349;") Then
                    Try
                        ResponseXML = ResponseXML.Replace("?", "ŝ")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXML = ResponseXML.Replace("�", "ŝ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#251;") Then
                    Try
                        ResponseXML = ResponseXML.Replace("?", "û")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXML = ResponseXML.Replace("�", "û")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#373;") Then
                    Try
                        ResponseXML = ResponseXML.Replace("?", "ŵ")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXML = ResponseXML.Replace("�", "ŵ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#375;") Then
                    Try
                        ResponseXML = ResponseXML.Replace("?", "ŷ")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXML = ResponseXML.Replace("�", "ŷ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#7825;") Then
                    Try
                        ResponseXML = ResponseXML.Replace("?", "ẑ")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXML = ResponseXML.Replace("�", "ẑ")
                    Catch ex As Exception

                    End Try
                Else
                    ' With no escaped letter in the name, every ? in the response is removed.
                    ResponseXML = ResponseXML.Replace("?", "")
                End If

                ' An empty envelope means the ledger has no vouchers in the period. The ledger is
                ' skipped with no rows and no scratch sheet. Validation records the outcome of the
                ' last ledger processed.
                If ResponseXML.Contains("<ENVELOPE></ENVELOPE>") Then
                    Validation = "Yes"
                    Continue For
                End If
                Validation = "No"
                Try
                    ' HttpReplace takes no arguments, so it can act only on state outside this
                    ' method. Its errors are ignored, and it runs a second time just after this
                    ' Try for every ledger that was not skipped.
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' The loop is not left here, and processing of this ledger continues below the
                ' Try.
                EndProgressBar()
                ' Screen updating comes back on here and stays on for the rest of the run, unless
                ' it is switched off again further down.
                Globals.ThisAddIn.Application.ScreenUpdating = True
                ' The message appears once for each ledger whose request or response handling
                ' throws, so several failing ledgers mean several prompts.
                MessageBox.Show("No response received from Tally", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                EndProgressBar()
            End Try


            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            Dim value As [String] = Nothing
            value = RTxt_XML.Text
            ' The text box value is replaced at once, so value carries the raw response, after the
            ' letter repair above, into the cleanup steps below.
            value = ResponseXML

            ' The response stays on the system clipboard until the Clear call further down,
            ' replacing whatever the user had copied.
            Global.System.Windows.Forms.Clipboard.SetText(value)

            ' Worksheets.Add makes the new sheet active, and the ActiveSheet.Delete below removes
            ' that same sheet again.
            Dim RowName As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add _
                  (Type.Missing, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name), _
                    Type.Missing, Type.Missing)


            Try
                Try
                    ' CR and LF become spaces here. The narration patterns below depend on these
                    ' exact spaces.
                    value = value.Replace(vbCr, " ")
                Catch ex As Exception

                End Try
                Try
                    value = value.Replace(vbLf, " ")
                Catch ex As Exception

                End Try

                ' Empty DSPVCHDATE elements are removed before parsing because every DSPVCHDATE
                ' node produces a grid row further down.
                If value.Contains("<DSPVCHDATE></DSPVCHDATE>") Then
                    value = value.Replace("<DSPVCHDATE></DSPVCHDATE>", "")
                End If
                If value.Contains("</DSPVCHCRAMT>") Then
                    ' Every closing credit tag gains an empty narration element after it. Example:
                    ' "<DSPVCHCRAMT>50</DSPVCHCRAMT>" becomes
                    ' "<DSPVCHCRAMT>50</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>".
                    value = value.Replace("</DSPVCHCRAMT>", "</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>")
                End If
                ' This pattern only matches once CR and LF have become single spaces, so changing
                ' those replacements changes what matches here. It removes the empty narration
                ' element inserted just above wherever a real one already follows the credit
                ' amount.
                If value.Contains("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>") Then
                    ' The six spaces in the pattern must equal the gap left between elements once
                    ' the line breaks are spaces. With any other gap both narration elements stay,
                    ' and the lists built below are unaffected because no narration element is
                    ' read.
                    value = value.Replace("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>", "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>")
                End If
            Catch ex As Exception

            End Try
            ' Each cleanup step reassigns value, so if a later step throws, the edits made before
            ' it are still kept here.
            ResponseXML = value

            Try
                ' Trim also removes leading whitespace, which XmlDocument would reject if it came
                ' before an XML declaration at the start of the response.
                ResponseXML = ResponseXML.Replace("""", "").Trim
            Catch ex As Exception

            End Try

            Try
                ' This removes the copy of the response placed on the clipboard above, before the
                ' grid is copied the same way after the loop.
                Global.System.Windows.Forms.Clipboard.Clear()
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' Alerts are switched off first so the delete does not ask for confirmation.
                Globals.ThisAddIn.Application.ActiveSheet.Delete
            Catch ex As Exception

            End Try
            EndProgressBar()
            ' Ledger is still escaped at this point, so the progress text shows "&amp;" and
            ' character references rather than the original letters.
            WINCER_PF.processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")

            ' In VB, comparing a String to Nothing is also true for an empty string.
            If ResponseXML = Nothing Then
                ' An empty response only closes the progress display here. Parsing is still
                ' attempted below, and its failure is handled like any other parse failure.
                EndProgressBar()
            Else
                Try
                    Dim Input = ResponseXML
                    ' Encoded CR, LF and &quot; are removed before the text is loaded as XML.
                    Dim RemoveSpecChar As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    ' Example: "Paid&#13;&#10;cash&quot;" becomes "Paidcash", so the words on
                    ' either side of an encoded line break are joined with no space. The pair is
                    ' listed first in the pattern, so it is removed as one match.
                    Dim [Output] = RemoveSpecChar.Replace(Input, "")
                    ResponseXML = [Output]

                Catch ex As Exception
                End Try

            End If
            Try
                ' Character 5 is not allowed in XML 1.0 and would make XmlDocument.Load fail, so
                ' it becomes a space.
                ResponseXML = ResponseXML.Replace(ChrW(5), " ")
            Catch ex As Exception

            End Try
            Try

                Dim myDoc As New System.Xml.XmlDocument 'Instantiate DOM
                ' If the string does not parse, GetNewXMLFile is called and the document is loaded
                ' from this fixed path instead. The same file is deleted after the sheet is
                ' formatted.
                Try
                    ' A StringReader lets XmlDocument read the in-memory text directly. Any
                    ' malformed text throws and switches to the file path below.
                    myDoc.Load(New StringReader(ResponseXML))

                Catch ex As Exception
                    GetNewXMLFile(ResponseXML)
                    ' If this second load also fails, the exception reaches the outer catch at the
                    ' end of the loop body, which adds the still escaped ledger name to
                    ' NoRecord_All.
                    myDoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try
                Try
                    ResponseXML = ResponseXML.Replace("&amp:", "&")
                Catch ex As Exception

                End Try

                ' Each field becomes its own list, and the lists are matched by position. The i-th
                ' date, account, type, number, debit and credit together form row i. A node that
                ' fails or is missing from one list moves every later value in that list up one
                ' row against the others.
                Dim NRX As System.Xml.XmlNodeList = myDoc.DocumentElement.SelectNodes("/ENVELOPE")

                Dim DSPVCHDATE As [String] = Nothing
                Dim arraylist_DSPVCHDATE As New ArrayList()

                Dim DSPVCHLEDACCOUNT As [String] = Nothing
                Dim arraylist_DSPVCHLEDACCOUNT As New ArrayList()

                Dim DSPVCHTYPE As [String] = Nothing
                Dim arraylist_DSPVCHTYPE As New ArrayList()

                Dim DSPEXPLVCHNUMBER As [String] = Nothing
                Dim arraylist_DSPEXPLVCHNUMBER As New ArrayList()

                Dim DSPVCHDRAMT As [String] = Nothing
                Dim arraylist_DSPVCHDRAMT As New ArrayList()

                Dim DSPVCHCRAMT As [String] = Nothing
                Dim arraylist_DSPVCHCRAMT As New ArrayList()
                ' A document has one root, so SelectNodes("/ENVELOPE") returns that root when it
                ' is named ENVELOPE and nothing otherwise. This loop therefore runs at most once
                ' per ledger, and a differently named root adds no rows and raises no error.
                For Each NR As System.Xml.XmlNode In NRX
                    Dim loopCount As Integer = 0

                    ' SelectNodes with a bare name reads only direct children of ENVELOPE. The
                    ' same tag nested deeper is not collected, here or for the five lists below.
                    Dim NRChildnode1 As XmlNodeList = NR.SelectNodes("DSPVCHDATE")
                    For Each info As XmlNode In NRChildnode1
                        Try

                            DSPVCHDATE = info.InnerText
                            ' The date is wrapped as text for the trip through the grid and the
                            ' clipboard paste. The wrapper is removed from column A only after the
                            ' paste, and Excel then re-reads the remaining text.
                            DSPVCHDATE = "CDate('" & DSPVCHDATE & "')"
                            arraylist_DSPVCHDATE.Add(DSPVCHDATE)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim NRChildnode610 As XmlNodeList = NR.SelectNodes("DSPVCHLEDACCOUNT")
                    For Each info As XmlNode In NRChildnode610
                        Try
                            ' Account text is stored unchanged, empty values included, so this
                            ' list keeps one entry per node.
                            DSPVCHLEDACCOUNT = info.InnerText
                            arraylist_DSPVCHLEDACCOUNT.Add(DSPVCHLEDACCOUNT)

                        Catch ex As Exception

                        End Try
                    Next

                    Dim NRChildnode8 As XmlNodeList = NR.SelectNodes("DSPVCHTYPE")
                    For Each info As XmlNode In NRChildnode8
                        Try


                            If info.InnerText <> "" Then
                                DSPVCHTYPE = info.InnerText

                            Else
                                ' A placeholder keeps this row's slot in the list. Column D blanks
                                ' are deleted later, so only rows with no type value at all are
                                ' removed.
                                DSPVCHTYPE = "-"

                            End If

                            ' Empty types enter as "-" rather than being skipped, so this list
                            ' stays aligned with the dates unless an exception occurs for a node.
                            arraylist_DSPVCHTYPE.Add(DSPVCHTYPE)

                        Catch ex As Exception

                        End Try
                    Next

                    Dim NRChildnode15 As XmlNodeList = NR.SelectNodes("DSPEXPLVCHNUMBER")
                    For Each info As XmlNode In NRChildnode15
                        Try


                            If info.InnerText <> "" Then
                                ' Example: text "ABCDEF 42)" loses its first six characters to
                                ' become " 42)", is trimmed to "42)", and then loses its last
                                ' character to give "42". Text that is empty after the trim makes
                                ' the second Remove throw, so that node also adds nothing and the
                                ' list shifts.
                                DSPEXPLVCHNUMBER = info.InnerText
                                ' Drops the first six characters of the voucher number text. Text
                                ' shorter than six characters throws here, and nothing is added
                                ' for that node.
                                DSPEXPLVCHNUMBER = DSPEXPLVCHNUMBER.Remove(0, 6)

                                ' Trims, then drops the last character. Length is read before Trim
                                ' runs.
                                DSPEXPLVCHNUMBER = DSPEXPLVCHNUMBER.Trim.Remove(DSPEXPLVCHNUMBER.Trim.Length - 1)
                            Else
                                ' An empty number gets the same "-" placeholder as an empty type,
                                ' so the row keeps its slot. The blank-row deletion on the sheet
                                ' looks only at column D, so this placeholder never causes a
                                ' deletion.
                                DSPEXPLVCHNUMBER = "-"

                            End If

                            arraylist_DSPEXPLVCHNUMBER.Add(DSPEXPLVCHNUMBER)

                        Catch ex As Exception

                        End Try
                    Next

                    Dim NRChildnode16 As XmlNodeList = NR.SelectNodes("DSPVCHDRAMT")
                    For Each Info1 As XmlNode In NRChildnode16
                        Try
                            DSPVCHDRAMT = Info1.InnerText
                            ' Minus signs are stripped from debits only, so debits show unsigned.
                            ' Credits are kept exactly as received.
                            DSPVCHDRAMT = DSPVCHDRAMT.Replace("-", "")
                            ' Example: "-1,250.00" is stored as "1,250.00". Every minus sign in
                            ' the text is removed, not only a leading one.
                            arraylist_DSPVCHDRAMT.Add(DSPVCHDRAMT)


                        Catch ex As Exception

                        End Try
                    Next

                    Dim NRChildnode17 As XmlNodeList = NR.SelectNodes("DSPVCHCRAMT")
                    For Each INFO As XmlNode In NRChildnode17
                        Try
                            DSPVCHCRAMT = INFO.InnerText
                            arraylist_DSPVCHCRAMT.Add(DSPVCHCRAMT)

                        Catch ex As Exception

                        End Try
                    Next


                    ' The row count comes from the DSPVCHDATE nodes alone. When another list is
                    ' shorter, Item(i) throws, the catch swallows it, and that cell stays empty.
                    For i = 0 To NRChildnode1.Count - 1
                        ' Rows.Add appends one empty row for this index. Rows from earlier ledgers
                        ' stay above it, because the grid is cleared only before the loop.
                        DGV_LedVch_Summary.Rows.Add()

                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(0).Value = arraylist_DSPVCHDATE.Item(i)
                        Catch ex As Exception

                        End Try
                        Try
                            ' Only the &amp; escape is undone for the displayed ledger name.
                            Ledger = Ledger.Replace("&amp;", "&")
                            ' For the earlier example, column B shows "P&#226;te & Co": the
                            ' ampersand is restored but the character reference stays. After the
                            ' first row Ledger no longer holds &amp;, so the replacement changes
                            ' nothing for the remaining rows.
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(1).Value = Ledger
                        Catch ex As Exception

                        End Try

                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(2).Value = arraylist_DSPVCHLEDACCOUNT.Item(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(3).Value = arraylist_DSPVCHTYPE.Item(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(4).Value = arraylist_DSPEXPLVCHNUMBER.Item(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(5).Value = arraylist_DSPVCHDRAMT.Item(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(6).Value = arraylist_DSPVCHCRAMT.Item(i)
                        Catch ex As Exception

                        End Try
                    Next
                Next

            Catch ex As Exception
                ' Rows already added to the grid for this ledger before the error stay in place.
                ' The name recorded is whatever Ledger holds at that moment: escaped if the
                ' failure came before the row loop, with &amp; undone if it came after.
                NoRecord_All.Add(Ledger)
                EndProgressBar()
            End Try
        Next


        ' An empty grid, for example when every ledger returned an empty envelope, gets a sheet
        ' holding only the No Records Found label.
        If DGV_LedVch_Summary.RowCount = 0 Then
            EndProgressBar()
            ' The second argument of Worksheets.Add is After, so the new sheet goes right after
            ' the active sheet and becomes the active sheet that the lines below name and fill.
            Dim RowName As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add _
                    (Type.Missing, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name), _
                    Type.Missing, Type.Missing)

            Dim Filename As String = GFName
            Try
                SheetFileName = ListOfSheetNames(Filename)
                ' Renaming fails, and the sheet keeps Excel's default name, when the result is
                ' longer than 31 characters, contains a character Excel forbids in sheet names, or
                ' matches an existing sheet. For example, a 28-character SheetFileName gives a
                ' 32-character name. The error is ignored.
                Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' FormulaR1C1 receives plain text, so A1 simply holds the label.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"

            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.Selection.Font.Bold = True

            Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()

        Else
            ' Because Validation is set to No here, the check further down goes on to the full
            ' formatting even when the last ledger returned an empty envelope, unless a helper
            ' called in between changes it.
            Validation = "No"
            Dim RowName As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add _
                  (Type.Missing, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name), _
                    Type.Missing, Type.Missing)

            Dim Filename As String = GFName
            Try
                SheetFileName = ListOfSheetNames(Filename)
                Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
            Catch ex As Exception

            End Try

            Try
                ' Delimiters takes no arguments and runs before any data is written to the sheet.
                ' Its errors are ignored.
                Delimiters()
            Catch ex As Exception

            End Try

            ' The header text is written here because the copy below is made with
            ' EnableWithoutHeaderText.
            Dim col As Integer = 0
            For col = 0 To DGV_LedVch_Summary.Columns.Count - 1
                ' Row 1 gets one header per grid column, so the sheet's header count matches the
                ' grid's column count.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, col + 1) = DGV_LedVch_Summary.Columns(col).HeaderText.ToString()
            Next
            Dim xlSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misval = Type.Missing
            With xlSheet
                .Range("A1", misval).EntireRow.Font.Bold = True

                ' The grid goes to Excel through the system clipboard, which replaces whatever the
                ' user had copied. The clipboard is cleared after the paste.
                DGV_LedVch_Summary.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_LedVch_Summary.SelectAll()
                ' The DataGridView copy format is tab-separated text with one line per row, and
                ' the paste below spreads it across columns from A onward. Example line for a row
                ' with no credit: CDate('X'), a tab, the ledger, a tab, the account, a tab, the
                ' type, a tab, 42, a tab, 1,250.00, then a final tab.
                Dim sdf As String = TryCast(DGV_LedVch_Summary.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(sdf, TextDataFormat.UnicodeText)

                ' Row 1 holds headers, so 120 grid rows are pasted into rows 2 to 121.
                .Range("A2:" & ConvertToLetter(DGV_LedVch_Summary.ColumnCount) & DGV_LedVch_Summary.RowCount + 1, misval).Select()
                ' Paste writes into the current selection, so the selection of A2 through the last
                ' column and row must come directly before it.
                .Paste()
                Clipboard.Clear()
            End With

            ' Only this local reference is released. Later lines reach the same sheet again
            ' through ActiveSheet.
            releaseObject1(xlSheet)


            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            ' The whole used range is top and left aligned first. The header row and the
            ' column-specific alignments set later override parts of this.
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).select
            ' With row 2 selected, FreezePanes keeps row 1 visible while scrolling.
            ' FreezeHeaderRow is also called further down.
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            ' Row 1 is centred here but set left again by the alignment steps further down, which
            ' run later and so decide its final alignment.
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter

            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

            ' Columns wider than 80 are capped at 80, and those columns get wrapped text.
            For i As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                ' Selecting the entire column makes Selection.ColumnWidth return that column's
                ' single width, which the check compares to 80. Example: a narration column
                ' autofitted to 95 is set to 80 and its text wraps, while a column of 40 is left
                ' as it is.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select
            Next

            FreezeHeaderRow()
            If DGV_LedVch_Summary.RowCount = 0 Or Validation = "Yes" Then
            Else
                Globals.ThisAddIn.Application.DisplayAlerts = False

                Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").select
                ' These two replacements strip the CDate(' and ') wrapper added to each date while
                ' parsing. They must stay limited to column A.
                Globals.ThisAddIn.Application.Selection.Replace _
                                                        (What:="CDate('", Replacement:="", LookAt:=Excel.XlLookAt.xlPart _
                                                                    , SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False _
                                                                    , SearchFormat:=False, ReplaceFormat:=False)


                ' Example: "CDate('X')" becomes "X')" after the first replace and "X" after this
                ' one. LookAt xlPart lets each match be only a piece of the cell text.
                Globals.ThisAddIn.Application.Selection.Replace _
                                                        (What:="')", Replacement:="", LookAt:=Excel.XlLookAt.xlPart _
                                                                    , SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False _
                                                                    , SearchFormat:=False, ReplaceFormat:=False)
                Try
                    ' HormoniseColName runs after the date wrapper is removed and before the
                    ' alignment and header searches below. Its errors are ignored.
                    HormoniseColName()
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select
                    ' Column layout: A date, B ledger, C ledger account, D type, E voucher number,
                    ' F debit, G credit.
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    ' Selecting row 2 of a range and then its entire columns applies the alignment
                    ' to whole columns, so B to D become left aligned and E to G right aligned
                    ' from top to bottom.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B2:D2").Select
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                    Globals.ThisAddIn.Application.ActiveSheet.Range("E2:G2").Select
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Catch ex As Exception

                End Try

                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").EntireColumn.Select
                    ' F and G hold the debit and credit amounts.
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception

                End Try


                Try
                    ' The header row is aligned last, so it ends up left aligned even though the
                    ' column-wide alignments above also covered row 1.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                    Globals.ThisAddIn.Application.Selection.EntireRow.Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                Catch ex As Exception

                End Try


                ' This deletion runs before the sort, so the sort only sees rows that have a type
                ' or its placeholder.
                Try
                    ' Column D holds the voucher type, and rows with a blank type are deleted.
                    ' SpecialCells raises an error when no blank cell exists, and the catch treats
                    ' that as nothing to delete.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("D").SpecialCells(Excel.XlCellType.xlCellTypeBlanks).EntireRow.Delete()
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Catch ex As Exception

                End Try
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select

                    ' The sort targets the sheet named by LedgerName1, not necessarily the active
                    ' sheet. The keys are date, then type, then voucher number, and row 1 is kept
                    ' as the header.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Clear()
                    ' Row 1048576 and column XFD are the last row and column of an Excel
                    ' worksheet, so the keys and the set range take in every pasted row whatever
                    ' the count. Application.Range resolves these addresses against the active
                    ' sheet.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("A2:A1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:= _
                        Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("D2:D1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:= _
                        Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("E2:E1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:= _
                        Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
                    With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort
                        .SetRange(Globals.ThisAddIn.Application.Range("A1:XFD1048576"))
                        .Header = Excel.XlYesNoGuess.xlYes
                        .MatchCase = False
                        .Orientation = Excel.Constants.xlBoth
                        .SortMethod = Excel.XlSortMethod.xlPinYin
                        ' Apply runs the sort. Any error, such as LedgerName1 naming no existing
                        ' sheet, is ignored, and the rows then stay in paste order.
                        .Apply()
                    End With

                Catch ex As Exception

                End Try

                Try
                    If Chk_Parent.Checked = True Or Chk_PrimaryGroup.Checked = True Then
                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        ' Alerts and screen updating are switched off again before the helper
                        ' runs. The no-response path earlier in the run can have switched screen
                        ' updating on.
                        Globals.ThisAddIn.Application.ScreenUpdating = False
                        ' ActShtName is set from the new sheet before AddingParentAndPrimaryGroup
                        ' runs.
                        ActShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                        ' The header removals below then act on the sheet as this helper leaves
                        ' it, for each box that is unchecked.
                        AddingParentAndPrimaryGroup()
                    End If
                Catch ex As Exception

                End Try

                If Chk_PrimaryGroup.Checked = False Then
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select
                        ' xlWhole keeps LN_PrimaryGroup from matching CorrLN_PrimaryGroup. When
                        ' the header is absent, Find returns Nothing, the Select throws, and no
                        ' column is deleted.
                        Globals.ThisAddIn.Application.Selection.Find(What:="CorrLN_PrimaryGroup", After:=Globals.ThisAddIn.Application.ActiveCell _
                                                                , LookIn:=Excel.XlFindLookIn.xlFormulas _
                                                                , LookAt:=Excel.XlLookAt.xlWhole _
                                                                , SearchOrder:=Excel.XlSearchOrder.xlByRows _
                                                                , SearchDirection:=Excel.XlSearchDirection.xlNext _
                                                                , MatchCase:=False _
                                                                , SearchFormat:=False).Select
                        ' The found cell's address, for example $H$1, goes through REMOVEALPHA,
                        ' and the result is used as both ends of the Columns range, so exactly one
                        ' whole column is deleted.
                        Dim CL As String = Globals.ThisAddIn.Application.Selection.Address
                        CL = REMOVEALPHA(CL)
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(CL & ":" & CL & "").Delete
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                    Catch ex As Exception

                    End Try
                    Try
                        ' Selecting row 1 first limits Find to the header row. Reselecting A1
                        ' after each deletion makes the next search start from the same place.
                        Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select
                        Globals.ThisAddIn.Application.Selection.Find(What:="LN_PrimaryGroup", After:=Globals.ThisAddIn.Application.ActiveCell _
                                                                , LookIn:=Excel.XlFindLookIn.xlFormulas _
                                                                , LookAt:=Excel.XlLookAt.xlWhole _
                                                                , SearchOrder:=Excel.XlSearchOrder.xlByRows _
                                                                , SearchDirection:=Excel.XlSearchDirection.xlNext _
                                                                , MatchCase:=False _
                                                                , SearchFormat:=False).Select
                        Dim CL As String = Globals.ThisAddIn.Application.Selection.Address
                        CL = REMOVEALPHA(CL)
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(CL & ":" & CL & "").Delete
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                    Catch ex As Exception

                    End Try
                End If

                ' Same removal as above, for the parent columns when they are not wanted.
                If Chk_Parent.Checked = False Then
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select
                        Globals.ThisAddIn.Application.Selection.Find(What:="CorrLN_Parent", After:=Globals.ThisAddIn.Application.ActiveCell _
                                                                , LookIn:=Excel.XlFindLookIn.xlFormulas _
                                                                , LookAt:=Excel.XlLookAt.xlWhole _
                                                                , SearchOrder:=Excel.XlSearchOrder.xlByRows _
                                                                , SearchDirection:=Excel.XlSearchDirection.xlNext _
                                                                , MatchCase:=False _
                                                                , SearchFormat:=False).Select
                        Dim CL As String = Globals.ThisAddIn.Application.Selection.Address
                        CL = REMOVEALPHA(CL)
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(CL & ":" & CL & "").Delete
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                    Catch ex As Exception

                    End Try
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select
                        Globals.ThisAddIn.Application.Selection.Find(What:="LN_Parent", After:=Globals.ThisAddIn.Application.ActiveCell _
                                                                , LookIn:=Excel.XlFindLookIn.xlFormulas _
                                                                , LookAt:=Excel.XlLookAt.xlWhole _
                                                                , SearchOrder:=Excel.XlSearchOrder.xlByRows _
                                                                , SearchDirection:=Excel.XlSearchDirection.xlNext _
                                                                , MatchCase:=False _
                                                                , SearchFormat:=False).Select
                        Dim CL As String = Globals.ThisAddIn.Application.Selection.Address
                        CL = REMOVEALPHA(CL)
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(CL & ":" & CL & "").Delete
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                    Catch ex As Exception

                    End Try
                End If
                Try
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    ' AutoFilter without arguments toggles the filter. It is called once, on a
                    ' freshly built sheet.
                    Globals.ThisAddIn.Application.Selection.AutoFilter
                Catch ex As Exception

                End Try

                Try
                    ' Removes the fallback file used when the response string failed to parse.
                    If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                        IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                    End If
                Catch ex As Exception

                End Try

            End If
            ' Every sheet built here is recorded in ShtArrangement, including the No Records Found
            ' sheet.
            ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)

            ' Closes the progress display once the sheet is finished. The No Records Found branch
            ' closes it at its start instead.
            EndProgressBar()
        End If
    End Sub

End Class
