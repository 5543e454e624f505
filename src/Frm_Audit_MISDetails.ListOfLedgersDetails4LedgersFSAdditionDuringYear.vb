' Pulls the voucher lines of every ledger checked in Chk_ListOfLedgers from an XML export service
' and writes the debit-side entries to a new Excel sheet. For each ledger, the name is escaped for
' XML and placed in a "Ledger Vouchers" export request stored in RequestXML. The text returned by
' Response_TallyRequest is then cleaned, parsed with XmlDocument and split into parallel
' ArrayLists, one per element name. Entries with an empty credit amount become rows of
' DGV_LedVch_Summary, and after the last ledger those rows go through the clipboard into a sheet
' named "Vch_" plus the ListOfSheetNames result. That sheet is then formatted, sorted and given
' optional group columns, its Credit column is dropped, and Debit is renamed Amount.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools.Ribbon
Imports System.Text.RegularExpressions

Partial Public Class Frm_Audit_MISDetails
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes no parameters and returns nothing. It reads members declared outside this method, such
    ''' as gReMinVal, gReMaxVal, GFName, pfFolderPath and LedgerName1. It writes Ledger,
    ''' SelectedLedgerName, RequestXML, Validation, SheetFileName, ActShtName and NoRecord_All, so
    ''' callers see its results only through those members, the grid and the workbook.
    ''' </summary>
    Private Sub ListOfLedgersDetails4LedgersFSAdditionDuringYear()

        ' Screen updating and alerts stay off for the whole run. Alerts must be off so that
        ' ActiveSheet.Delete further down removes the scratch sheet without a confirmation prompt.
        ' ScreenUpdating is turned back on only in the request-failure handler.
        With Globals.ThisAddIn.Application
            .ScreenUpdating = False
            .DisplayAlerts = False
        End With

        Try
            ' Any exception from SelectAll is swallowed, so the loop below runs over whatever
            ' CheckedItems holds at that moment. With nothing checked, the loop body never runs
            ' and the "No Records Found" sheet is produced.
            SelectAll(Chk_ListOfLedgers)
        Catch ex As Exception

        End Try
        ' Rows from an earlier run are removed first, because the RowCount tests after the loop
        ' choose between the empty-result sheet and the data sheet. Rows from every ledger in this
        ' run then build up in the same grid.
        DGV_LedVch_Summary.Rows.Clear()
        DGV_LedVch_Summary.DataSource = Nothing
        Call StartProgressBar1()
        Dim XMLResponse As String = Nothing
        ' Reset once, before the loop, not per ledger. Inside the loop it is rebuilt only when
        ' Rb_TallyGateway or Rb_Custom is checked, so with neither checked it stays Nothing for
        ' the first ledger and keeps the previous ledger's request after that.
        RequestXML = Nothing

        ' Start For Each Ledger to extract Ledger Name
        For Each itmChecked In Chk_ListOfLedgers.CheckedItems
            ' Ledger is a member, not a local, and is overwritten with the escaped form below. The
            ' listed text itself stays reachable through itmChecked for the grid.
            Ledger = itmChecked.ToString
            ' Each check below runs in turn, so every listed character found is replaced.
            If (Ledger.Contains("&")) Then
                Try
                    ' The name is concatenated raw into the LEDGERNAME element of the request, and
                    ' an unescaped "&" would make that XML not well-formed; so would a "<".
                    Ledger = Ledger.Replace("&", "&amp;")
                Catch ex As Exception

                End Try
            End If
            ' This runs after the ampersand step. In the other order, the "&" of "&lt;" would
            ' itself be turned into "&amp;", giving "&amp;lt;". The same holds for every numeric
            ' reference inserted below, which is why those steps also come after the ampersand
            ' step.
            Ledger = Ledger.Replace("<", "&lt;")
            If (Ledger.Contains("""")) Then
                Try
                    ' Double quotes are dropped, not escaped, so a listed name A"B is sent as AB.
                    ' Double quotes are later also removed from the whole response text.
                    Ledger = Ledger.Replace("""", "")
                Catch ex As Exception

                End Try
            End If
            ' Each listed circumflex letter is swapped for its decimal character reference; for
            ' example, "Crêpe" becomes "Cr&#234;pe". The Contains guard only skips work, since
            ' Replace gives the same result when the letter is absent. Characters not in this list
            ' pass unchanged into the request.
            If (Ledger.Contains("Â")) Then
                Try
                    Ledger = Ledger.Replace("Â", "&#194;")
                Catch ex As Exception

                End Try
            End If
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
            ' These references must match, character for character, the strings tested in the
            ' restore chain after the request, because that chain finds which letter to put back
            ' by looking for its reference inside the escaped Ledger.
            If (Ledger.Contains("Ẑ")) Then
                Try
                    Ledger = Ledger.Replace("Ẑ", "&#7824;")
                Catch ex As Exception

                End Try
            End If
            ' The lowercase letters follow the same scheme. Every listed letter is checked for
            ' every name, so one name can end up holding references for several different letters.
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
            ' SelectedLedgerName receives the escaped form, so any code reading it sees "&amp;" or
            ' a numeric reference rather than the character shown in the list.
            SelectedLedgerName = Ledger
            Try
                ' Send XML Request to TallyERP9
                If (Rb_TallyGateway.Checked = True) Then
                    ' The period runs from "01/04/" joined to gReMinVal up to "31/03/" joined to
                    ' gReMaxVal; for example, a gReMinVal of X gives the text "01/04/X" in
                    ' SVFROMDATE. The escaped Ledger goes inside LEDGERNAME. The doubled quotes in
                    ' the ADD lines are VB's way of putting one quote character into the string.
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
                                                                                            "<ADD> SET: SVFROMDATE :""" & "01/04/" & gReMinVal & """</ADD>" &
                                                                                            "<ADD> SET: SVTODATE :""" & "31/03/" & gReMaxVal & """</ADD>" &
                                                                                             "<ADD> SET:ExplodeNarrFlag :""No""</ADD>" &
                                                            "</REPORT>" &
                                                                                   "</TDLMESSAGE>" &
                                                                                "</TDL>" &
                                                                            "</DESC>" &
                                                                        "</BODY>" &
                                                                    "</ENVELOPE>"
                ElseIf (Rb_Custom.Checked = True) Then
                    ' Builds the same request text as the Rb_TallyGateway branch, character for
                    ' character. The two radio buttons differ only in which one must be checked
                    ' for RequestXML to be assigned.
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
                                                                                            "<ADD> SET: SVFROMDATE :""" & "01/04/" & gReMinVal & """</ADD>" &
                                                                                            "<ADD> SET: SVTODATE :""" & "31/03/" & gReMaxVal & """</ADD>" &
                                                                                             "<ADD> SET:ExplodeNarrFlag :""No""</ADD>" &
                                                            "</REPORT>" &
                                                                                   "</TDLMESSAGE>" &
                                                                                "</TDL>" &
                                                                            "</DESC>" &
                                                                        "</BODY>" &
                                                                    "</ENVELOPE>"
                End If

                XMLResponse = Nothing
                ' Response_TallyRequest takes no argument; RequestXML, a member set just above, is
                ' the only request text this method prepares for it. If it returns Nothing, the
                ' Contains test at the end of this Try throws, so control reaches the failure
                ' handler whichever branch of the chain ran.
                XMLResponse = Response_TallyRequest()
                ' Only the first matching branch runs, in list order, with uppercase letters
                ' before lowercase. That branch replaces every "?" and every second marker
                ' character anywhere in the response with its one letter. For example, for
                ' "Cr&#234;pe" each "?" becomes "ê". A name holding both Â and ê restores only Â,
                ' since Â is tested first.
                If (Ledger.Contains("&#194;")) Then
                    Try
                        ' Each Replace sits in its own Try, so a failure in the "?" pass still
                        ' lets the second pass run.
                        XMLResponse = XMLResponse.Replace("?", "Â")
                    Catch ex As Exception

                    End Try
                    Try
                        XMLResponse = XMLResponse.Replace("�", "Â")
                    Catch ex As Exception

                    End Try
                ElseIf (Ledger.Contains("&#264;")) Then
                    Try
                        XMLResponse = XMLResponse.Replace("?", "Ĉ")
                    Catch ex As Exception

                    End Try
                    Try
                        XMLResponse = XMLResponse.Replace("�", "Ĉ")
                    Catch ex As Exception

                    End Try
                ElseIf (Ledger.Contains("&#202;")) Then
                    Try
                        XMLResponse = XMLResponse.Replace("?", "Ê")
                    Catch ex As Exception

                    End Try
                    Try
                        XMLResponse = XMLResponse.Replace("�", "Ê")
                    Catch ex As Exception

                    End Try
                ElseIf (Ledger.Contains("&#284;")) Then
                    Try
                        XMLResponse = XMLResponse.Replace("?", "Ĝ")
                    Catch ex As Exception

                    End Try
                    Try
                        XMLResponse = XMLResponse.Replace("�", "Ĝ")
                    Catch ex As Exception

                    End Try
                ElseIf (Ledger.Contains("&#292;")) Then
                    Try
                        XMLResponse = XMLResponse.Replace("?", "Ĥ")
                    Catch ex As Exception

                    End Try
                    Try
                        XMLResponse = XMLResponse.Replace("�", "Ĥ")
                    Catch ex As Exception

                    End Try
                ElseIf (Ledger.Contains("&#206;")) Then
                    Try
                        XMLResponse = XMLResponse.Replace("?", "Î")
                    Catch ex As Exception

                    End Try
                    Try
                        XMLResponse = XMLResponse.Replace("�", "Î")
                    Catch ex As Exception

                    End Try
                ElseIf (Ledger.Contains("&#308;")) Then
                    Try
                        XMLResponse = XMLResponse.Replace("?", "Ĵ")
                    Catch ex As Exception

                    End Try
                    Try
                        XMLResponse = XMLResponse.Replace("�", "Ĵ")
                    Catch ex As Exception

                    End Try
                ElseIf (Ledger.Contains("&#212;")) Then
                    Try
                        XMLResponse = XMLResponse.Replace("?", "Ô")
                    Catch ex As Exception

                    End Try
                    Try
                        XMLResponse = XMLResponse.Replace("�", "Ô")
                    Catch ex As Exception

                    End Try
                ElseIf (Ledger.Contains("&#348;")) Then
                    Try
                        XMLResponse = XMLResponse.Replace("?", "Ŝ")
                    Catch ex As Exception

                    End Try
                    Try
                        XMLResponse = XMLResponse.Replace("�", "Ŝ")
                    Catch ex As Exception

                    End Try
                ElseIf (Ledger.Contains("&#219;")) Then
                    Try
                        XMLResponse = XMLResponse.Replace("?", "Û")
                    Catch ex As Exception

                    End Try
                    Try
                        XMLResponse = XMLResponse.Replace("�", "Û")
                    Catch ex As Exception

                    End Try
                ElseIf (Ledger.Contains("&#372;")) Then
                    Try
                        XMLResponse = XMLResponse.Replace("?", "Ŵ")
                    Catch ex As Exception

                    End Try
                    Try
                        XMLResponse = XMLResponse.Replace("�", "Ŵ")
                    Catch ex As Exception

                    End Try
                ElseIf (Ledger.Contains("&#374;")) Then
                    Try
                        XMLResponse = XMLResponse.Replace("?", "Ŷ")
                    Catch ex As Exception

                    End Try
                    Try
                        XMLResponse = XMLResponse.Replace("�", "Ŷ")
                    Catch ex As Exception

                    End Try
                ElseIf (Ledger.Contains("&#7824;")) Then
                    Try
                        XMLResponse = XMLResponse.Replace("?", "Ẑ")
                    Catch ex As Exception

                    End Try
                    Try
                        XMLResponse = XMLResponse.Replace("�", "Ẑ")
                    Catch ex As Exception

                    End Try
                ElseIf (Ledger.Contains("&#226;")) Then
                    Try
                        XMLResponse = XMLResponse.Replace("?", "â")
                    Catch ex As Exception

                    End Try
                    Try
                        XMLResponse = XMLResponse.Replace("�", "â")
                    Catch ex As Exception

                    End Try
                ElseIf (Ledger.Contains("&#265;")) Then
                    Try
                        XMLResponse = XMLResponse.Replace("?", "ĉ")
                    Catch ex As Exception

                    End Try
                    Try
                        XMLResponse = XMLResponse.Replace("�", "ĉ")
                    Catch ex As Exception

                    End Try
                ElseIf (Ledger.Contains("&#234;")) Then
                    Try
                        XMLResponse = XMLResponse.Replace("?", "ê")
                    Catch ex As Exception

                    End Try
                    Try
                        XMLResponse = XMLResponse.Replace("�", "ê")
                    Catch ex As Exception

                    End Try
                ElseIf (Ledger.Contains("&#285;")) Then
                    Try
                        XMLResponse = XMLResponse.Replace("?", "ĝ")
                    Catch ex As Exception

                    End Try
                    Try
                        XMLResponse = XMLResponse.Replace("�", "ĝ")
                    Catch ex As Exception

                    End Try
                ElseIf (Ledger.Contains("&#293;")) Then
                    Try
                        XMLResponse = XMLResponse.Replace("?", "ĥ")
                    Catch ex As Exception

                    End Try
                    Try
                        XMLResponse = XMLResponse.Replace("�", "ĥ")
                    Catch ex As Exception

                    End Try
                ElseIf (Ledger.Contains("&#238;")) Then
                    Try
                        XMLResponse = XMLResponse.Replace("?", "î")
                    Catch ex As Exception

                    End Try
                    Try
                        XMLResponse = XMLResponse.Replace("�", "î")
                    Catch ex As Exception

                    End Try
                ElseIf (Ledger.Contains("&#309;")) Then
                    Try
                        XMLResponse = XMLResponse.Replace("?", "ĵ")
                    Catch ex As Exception

                    End Try
                    Try
                        XMLResponse = XMLResponse.Replace("�", "ĵ")
                    Catch ex As Exception

                    End Try
                ElseIf (Ledger.Contains("&#244;")) Then
                    Try
                        XMLResponse = XMLResponse.Replace("?", "ô")
                    Catch ex As Exception

                    End Try
                    Try
                        XMLResponse = XMLResponse.Replace("�", "ô")
                    Catch ex As Exception

                    End Try
                ElseIf (Ledger.Contains("&#349;")) Then
                    Try
                        XMLResponse = XMLResponse.Replace("?", "ŝ")
                    Catch ex As Exception

                    End Try
                    Try
                        XMLResponse = XMLResponse.Replace("�", "ŝ")
                    Catch ex As Exception

                    End Try
                ElseIf (Ledger.Contains("&#251;")) Then
                    Try
                        XMLResponse = XMLResponse.Replace("?", "û")
                    Catch ex As Exception

                    End Try
                    Try
                        XMLResponse = XMLResponse.Replace("�", "û")
                    Catch ex As Exception

                    End Try
                ElseIf (Ledger.Contains("&#373;")) Then
                    Try
                        XMLResponse = XMLResponse.Replace("?", "ŵ")
                    Catch ex As Exception

                    End Try
                    Try
                        XMLResponse = XMLResponse.Replace("�", "ŵ")
                    Catch ex As Exception

                    End Try
                ElseIf (Ledger.Contains("&#375;")) Then
                    Try
                        XMLResponse = XMLResponse.Replace("?", "ŷ")
                    Catch ex As Exception

                    End Try
                    Try
                        XMLResponse = XMLResponse.Replace("�", "ŷ")
                    Catch ex As Exception

                    End Try
                ElseIf (Ledger.Contains("&#7825;")) Then
                    Try
                        XMLResponse = XMLResponse.Replace("?", "ẑ")
                    Catch ex As Exception

                    End Try
                    Try
                        XMLResponse = XMLResponse.Replace("�", "ẑ")
                    Catch ex As Exception

                    End Try
                Else
                    ' When the name has none of the listed references, every "?" is deleted from
                    ' the response instead of being restored; a value "A?B" comes out as "AB".
                    ' This line has no Try of its own, so a Nothing response throws here into the
                    ' outer handler.
                    XMLResponse = XMLResponse.Replace("?", "")
                End If
                ' An envelope with nothing inside counts as no data for this ledger. Validation
                ' becomes "Yes", and GoTo jumps to the label before Next, so no cleanup, scratch
                ' sheet, parsing or rows happen for it. Validation keeps "Yes" until a later
                ' ledger reaches the Else and sets "No".
                If (XMLResponse.Contains("<ENVELOPE></ENVELOPE>")) Then
                    Validation = "Yes"
                    GoTo Ledger
                Else
                    Validation = "No"
                End If
                Try
                    ' HttpReplace is a member method called without arguments. Its errors are
                    ' ignored so the response handling can go on.
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' The failure handler shows the message but does not leave the loop. Execution
                ' continues at the HttpReplace call below, and the remaining steps run for this
                ' ledger with whatever XMLResponse holds.
                Call EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("No response received from Tally", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Call EndProgressBar()
            End Try
            Try
                ' Runs after the Try on both paths, so on the success path HttpReplace is called a
                ' second time for the same ledger.
                HttpReplace()
            Catch ex As Exception

            End Try
            ' Show the Response data in string format 
            Dim MyResponseData As String = Nothing
            MyResponseData = RTxt_XML.Text
            ' The text box value read just above is replaced at once, so the steps below work on
            ' the response only.
            MyResponseData = XMLResponse
            Try
                ' Clipboard.SetText throws for an empty or Nothing text, and the Catch hides that.
                ' The clipboard is cleared again a few steps below.
                Clipboard.SetText(MyResponseData)
            Catch ex As Exception

            End Try
            ' Worksheets.Add makes the new sheet active, so the ActiveSheet.Delete further down
            ' removes this same sheet, provided nothing in between changes the active sheet. Each
            ' ledger that gets this far therefore adds and removes one sheet.
            Dim WSht1 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Try
                Try
                    ' Carriage returns and line feeds each become one space, so the text is a
                    ' single line. A CR/LF pair followed by four spaces of indentation thus gives
                    ' the run of six spaces that the pattern below looks for.
                    MyResponseData = MyResponseData.Replace(vbCr, " ")
                Catch ex As Exception

                End Try
                Try
                    MyResponseData = MyResponseData.Replace(vbLf, " ")
                Catch ex As Exception

                End Try
                ' Empty date elements are dropped before parsing, so only vouchers that have a
                ' date yield a DSPVCHDATE node. The row loop later takes its count from those
                ' nodes.
                If (MyResponseData.Contains("<DSPVCHDATE></DSPVCHDATE>")) Then
                    MyResponseData = MyResponseData.Replace("<DSPVCHDATE></DSPVCHDATE>", "")
                End If
                ' Code Changed on 21-Jan-2021

                If (MyResponseData.Contains("</DSPVCHCRAMT>")) Then
                    ' An empty VCHLEDNARREXPLOSION element is inserted after every credit amount,
                    ' and the next step takes it out again where a real one already follows after
                    ' exactly six spaces. So "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>" ends up
                    ' unchanged, while "</DSPVCHCRAMT><DSPVCHDATE>" gains an empty element between
                    ' the two. If the gap is any other length, both elements remain.
                    MyResponseData = MyResponseData.Replace("</DSPVCHCRAMT>", "</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>")
                End If
                If (MyResponseData.Contains("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>")) Then
                    MyResponseData = MyResponseData.Replace("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>", "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>")
                End If

                ' Code Changed on 21-Jan-2021
            Catch ex As Exception

            End Try
            XMLResponse = MyResponseData
            Try
                ' Every double-quote character is deleted from the whole text, not only from
                ' values, and surrounding whitespace is trimmed. This happens before the XML is
                ' loaded below.
                XMLResponse = XMLResponse.Replace(Chr(34), "").Trim
            Catch ex As Exception

            End Try
            Try
                ' Clears the response text placed on the clipboard earlier in this iteration.
                Clipboard.Clear()
            Catch ex As Exception

            End Try
            Try
                ' Start code updated on 01-Jun-2020
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' Deletes the scratch sheet added above. With DisplayAlerts off, Excel does not
                ' ask for confirmation.
                Globals.ThisAddIn.Application.ActiveSheet.Delete
                ' End code updated on 01-Jun-2020
            Catch ex As Exception

            End Try

            ' The progress bar is ended before parsing, and the processThread message shown next
            ' serves as the wait notice for this ledger.
            Call EndProgressBar()

            ' show records
            Call WINCER_PF.processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")
            ' In VB, comparing a String to Nothing with = is also True for an empty string, so
            ' both an empty and a missing response skip the regex step.
            If XMLResponse = Nothing Then
                Call EndProgressBar()
            Else
                Try
                    Dim output As String = XMLResponse
                    ' Encoded CR/LF and &quot; are stripped so that text values stay on one line.
                    ' For example, "A&#13;&#10;B" becomes "AB". The CR/LF pair is listed first so
                    ' it is removed as a unit.
                    Dim rgx As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    Dim output2 As String = rgx.Replace(output, "")
                    XMLResponse = output2
                Catch ex As Exception

                End Try

            End If
            Try
                ' Character code 5 is turned into a space. When XMLResponse is Nothing, Replace
                ' throws and the Catch absorbs it.
                XMLResponse = XMLResponse.Replace(Chr(5), " ")
            Catch ex As Exception

            End Try
            Dim doc As Xml.XmlDocument
            Try
                doc = New Xml.XmlDocument
                Try
                    ' A parse failure falls back to GetNewXMLFile, after which the document is
                    ' loaded from test_Db.XML under pfFolderPath instead of from the string. If
                    ' that second load also fails, the exception reaches the outer Catch, which
                    ' records the ledger in NoRecord_All.
                    doc.Load(New IO.StringReader(XMLResponse))
                Catch ex As Exception
                    Call GetNewXMLFile(XMLResponse) 'This function coverts the special charectors to XML recognised formats.
                    doc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try
                Try
                    XMLResponse = XMLResponse.Replace("&amp:", "&")
                Catch ex As Exception

                End Try


                ' Read the XML node wise 
                Dim nodes As Xml.XmlNodeList = doc.DocumentElement.SelectNodes("/ENVELOPE")
                ' The absolute path "/ENVELOPE" selects at most one node, the document root when
                ' it is named ENVELOPE, so the loop below runs once or not at all. The six
                ' ArrayLists are filled in document order, one per element name, and are read
                ' later by a shared index, so entry i of each list is taken to describe the same
                ' voucher.
                Dim DSPVCHDATE_InnerText As String = Nothing
                Dim DSPVCHDATE_InnerText_A4000 As New ArrayList
                Dim DSPVCHLEDACCOUNT_InnerText As String = Nothing
                Dim DSPVCHLEDACCOUNT_InnerText_A4000 As New ArrayList
                Dim DSPVCHTYPE_InnerText As String = Nothing
                Dim DSPVCHTYPE_InnerText_A4000 As New ArrayList
                Dim DSPEXPLVCHNUMBER_InnerText As String = Nothing
                Dim DSPEXPLVCHNUMBER_InnerText_A4000 As New ArrayList
                Dim DSPVCHDRAMT_InnerText As String = Nothing
                Dim DSPVCHDRAMT_InnerText_A4000 As New ArrayList
                Dim DSPVCHCRAMT_InnerText As String = Nothing
                Dim DSPVCHCRAMT_InnerText_A4000 As New ArrayList
                For Each MainNode As Xml.XmlNode In nodes
                    Dim g_node As Integer = 0
                    ' Read the voucher date values in nodes and add in ArrayList
                    Dim nodeList As Xml.XmlNodeList = MainNode.SelectNodes("DSPVCHDATE")
                    ' SelectNodes with a bare element name returns only direct children of
                    ' ENVELOPE, so elements nested deeper are not collected into these lists.
                    For Each childnode As Xml.XmlNode In nodeList
                        Try
                            DSPVCHDATE_InnerText = childnode.InnerText
                            ' The date is stored as wrapped text, so a date text X becomes
                            ' "CDate('X')". After pasting, the wrapper is removed from column A
                            ' inside Excel.
                            DSPVCHDATE_InnerText = "CDate('" & DSPVCHDATE_InnerText & "')"
                            DSPVCHDATE_InnerText_A4000.Add(DSPVCHDATE_InnerText)
                        Catch ex As Exception

                        End Try
                    Next
                    Dim nodeListLedAccount As Xml.XmlNodeList = MainNode.SelectNodes("DSPVCHLEDACCOUNT")
                    For Each childnode As Xml.XmlNode In nodeListLedAccount
                        Try
                            ' Account names are stored exactly as read, empty ones included, so
                            ' this list holds one entry per DSPVCHLEDACCOUNT node.
                            DSPVCHLEDACCOUNT_InnerText = childnode.InnerText
                            DSPVCHLEDACCOUNT_InnerText_A4000.Add(DSPVCHLEDACCOUNT_InnerText)

                        Catch ex As Exception

                        End Try

                    Next

                    ' Read the VOUCHER TYPE and VOUCHER NUMBER Values in nodes and add in ArrayList 

                    Dim nodeListVchType As Xml.XmlNodeList = MainNode.SelectNodes("DSPVCHTYPE")
                    For Each childnode As Xml.XmlNode In nodeListVchType
                        Try
                            ' An empty voucher type is stored as "-". Because column D holds the
                            ' voucher type, this keeps the row alive through the later deletion of
                            ' rows that are blank in column D.
                            If Not (childnode.InnerText = "") Then
                                DSPVCHTYPE_InnerText = childnode.InnerText
                            Else
                                DSPVCHTYPE_InnerText = "-"
                            End If
                            DSPVCHTYPE_InnerText_A4000.Add(DSPVCHTYPE_InnerText)
                        Catch ex As Exception

                        End Try
                    Next
                    Dim nodeListVchNumber As Xml.XmlNodeList = MainNode.SelectNodes("DSPEXPLVCHNUMBER")
                    For Each childnode As Xml.XmlNode In nodeListVchNumber
                        Try
                            If Not (childnode.InnerText = "") Then
                                DSPEXPLVCHNUMBER_InnerText = childnode.InnerText
                                ' Drops the first six characters, then trims and drops the last
                                ' character. A 12-character text with no outer spaces keeps
                                ' characters 7 to 11, five in all. Texts of six characters or
                                ' fewer throw in Remove and are caught, so nothing is added for
                                ' that node. An empty text is stored as "-" instead.
                                DSPEXPLVCHNUMBER_InnerText = DSPEXPLVCHNUMBER_InnerText.Remove(0, 6)
                                DSPEXPLVCHNUMBER_InnerText = DSPEXPLVCHNUMBER_InnerText.Trim.Remove(DSPEXPLVCHNUMBER_InnerText.Trim.Length - 1)
                            Else
                                DSPEXPLVCHNUMBER_InnerText = "-"
                            End If
                            DSPEXPLVCHNUMBER_InnerText_A4000.Add(DSPEXPLVCHNUMBER_InnerText)
                        Catch ex As Exception

                        End Try
                    Next

                    ' Read the Ledger DR CR Amount Values in nodes and add in ArrayList 


                    Dim nodeListDrAmt As Xml.XmlNodeList = MainNode.SelectNodes("DSPVCHDRAMT")
                    For Each childnode As Xml.XmlNode In nodeListDrAmt
                        Try
                            DSPVCHDRAMT_InnerText = childnode.InnerText
                            ' Every minus sign is removed, so "-1500.00" is stored as "1500.00".
                            ' Credit amounts below are kept as returned.
                            DSPVCHDRAMT_InnerText = DSPVCHDRAMT_InnerText.Replace("-", "")
                            DSPVCHDRAMT_InnerText_A4000.Add(DSPVCHDRAMT_InnerText)
                        Catch ex As Exception

                        End Try
                    Next
                    Dim nodeListCrAmt As Xml.XmlNodeList = MainNode.SelectNodes("DSPVCHCRAMT")
                    For Each childnode As Xml.XmlNode In nodeListCrAmt
                        Try
                            DSPVCHCRAMT_InnerText = childnode.InnerText
                            ' Credit texts are kept unchanged, so the emptiness test in the row
                            ' loop sees exactly what the cleaned response held.
                            DSPVCHCRAMT_InnerText_A4000.Add(DSPVCHCRAMT_InnerText)
                        Catch ex As Exception

                        End Try
                    Next

                    ' The row count comes from the date list alone. An index past the end of the
                    ' credit list throws outside any Try and ends this ledger in the outer Catch.
                    ' An index past the end of any other list only leaves that cell empty, through
                    ' the cell's own Catch.
                    For i As Integer = 0 To nodeList.Count - 1
                        Dim Finally4000_InnerText As String = DSPVCHCRAMT_InnerText_A4000(i).ToString
                        ' Only entries whose credit text is empty become rows; a non-empty credit
                        ' jumps to Line4000 and the loop moves on. For example, credits "", "500",
                        ' "" over three dates give rows for the first and third entries only.
                        If Not Finally4000_InnerText = "" Then
                            GoTo Line4000
                        Else
                            ' Columns 0 to 6 receive, in order, the date, the listed ledger name,
                            ' the account, type, number, debit and credit. The Excel header row
                            ' written later follows this same column order.
                            DGV_LedVch_Summary.Rows.Add()
                            '#1
                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(0).Value = DSPVCHDATE_InnerText_A4000(i)
                            Catch ex As Exception

                            End Try
                            '#2
                            Try
                                ' Column B shows the name as listed, not the escaped one.
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(1).Value = itmChecked.ToString
                            Catch ex As Exception

                            End Try

                            '#3
                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(2).Value = DSPVCHLEDACCOUNT_InnerText_A4000(i)
                            Catch ex As Exception

                            End Try
                            '#4
                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(3).Value = DSPVCHTYPE_InnerText_A4000(i)
                            Catch ex As Exception

                            End Try
                            '#5
                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(4).Value = DSPEXPLVCHNUMBER_InnerText_A4000(i)
                            Catch ex As Exception

                            End Try
                            '#6
                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(5).Value = DSPVCHDRAMT_InnerText_A4000(i)
                            Catch ex As Exception

                            End Try
                            '#7
                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(6).Value = DSPVCHCRAMT_InnerText_A4000(i)
                            Catch ex As Exception

                            End Try
                        End If

' Reached both after filling a row and by the jump for non-empty credits. It only marks the end of
' the loop body.
Line4000:
                    Next
                Next
            Catch ex As Exception
                ' Any failure while parsing or filling rows lands here. The escaped ledger name is
                ' recorded in NoRecord_All, and rows already added for this ledger stay in the
                ' grid.
                NoRecord_All.Add(Ledger)
                Call EndProgressBar()
            End Try
' Target of the jump for empty envelopes. It sits directly before Next, so control moves on to the
' next checked ledger.
Ledger:
        Next
        ' After every ledger has been handled, an empty grid produces a sheet holding only the
        ' bold text "No Records Found" in A1. Otherwise the accumulated rows are written to a new
        ' sheet.
        If (DGV_LedVch_Summary.RowCount = 0) Then
            Call EndProgressBar()
            ' The sheet is named "Vch_" plus the ListOfSheetNames result for GFName. If that
            ' lookup or the rename fails, the Catch leaves Excel's own name on the sheet.
            Dim WSht = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            With Globals.ThisAddIn.Application
                Dim DefaultName1 As String = GFName
                Try
                    SheetFileName = ListOfSheetNames(DefaultName1)
                    .ActiveSheet.name = "Vch_" & SheetFileName

                Catch ex As Exception

                End Try
            End With
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.ActiveCell.formulaR1C1 = "No Records Found"
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.Selection.Font.Bold = True
            Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit
        Else
            ' Export Datagrid view data to Date Extraction Sheet
            Validation = "No"
            ' Validation is set to "No" just before this, so the later test of Validation = "Yes"
            ' sees "No" unless a helper called in between changes it.
            Dim ActSht = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            With Globals.ThisAddIn.Application
                Dim DefaultName As String = GFName
                Try
                    SheetFileName = ListOfSheetNames(DefaultName)
                    .ActiveSheet.name = "Vch_" & SheetFileName
                Catch ex As Exception

                End Try
            End With
            ' Delimeter Conversions
            Try
                ' Delimiters takes no arguments and its errors are ignored. It runs after the
                ' sheet exists and before anything is written to it.
                Delimiters()
            Catch ex As Exception

            End Try


            ' Write The DataGrid View Values to Active Sheet
            Dim columnHeader As Integer = 0
            ' Row 1 receives the grid's HeaderText values. columnHeader advances in step with
            ' myColumn, so sheet column n gets the header of grid column n - 1.
            For myColumn As Integer = 0 To DGV_LedVch_Summary.Columns.Count - 1
                With Globals.ThisAddIn.Application
                    .ActiveSheet.cells(1, myColumn + 1) = DGV_LedVch_Summary.Columns(columnHeader).HeaderText.ToString
                    columnHeader = columnHeader + 1
                End With
            Next
            Dim DataSht = Globals.ThisAddIn.Application.ActiveSheet
            ' Missing.Value fills the optional second argument of Range, so the call refers to A1
            ' alone.
            Dim NAR As Object = System.Reflection.Missing.Value
            With DataSht
                .Range("A1", NAR).EntireRow.Font.Bold = True
                ' Headers are left out of the copy because row 1 already holds them. SelectAll
                ' followed by GetClipboardContent yields every row as tab-separated Unicode text.
                DGV_LedVch_Summary.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText

                ' Select all the cells in the DataGridView.
                DGV_LedVch_Summary.SelectAll()

                ' Copy the cells to the clipboard.
                Dim str As String = TryCast(DGV_LedVch_Summary.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(str, TextDataFormat.UnicodeText)

                ' List All the values from Clipboard and paste to Active Sheet
                .Range("A2:" & ConvertToLetter(DGV_LedVch_Summary.ColumnCount) & CStr(DGV_LedVch_Summary.RowCount + 1), NAR).Select()
                ' The paste target starts at A2 and ends at row RowCount + 1, so 50 grid rows fill
                ' sheet rows 2 to 51. It ends in the column whose letter ConvertToLetter returns
                ' for the grid's column count.
                .Paste()

                Clipboard.Clear()
            End With
            ' releaseObject1 receives the sheet reference held in DataSht. Later steps reach the
            ' sheet again through ActiveSheet, not through this variable.
            releaseObject1(DataSht)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
            ' Freeze the First Row
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            ' Each used column still wider than 80 after AutoFit is capped at 80 and set to wrap
            ' text, so long values wrap instead of widening the sheet.
            For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True

                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select
            Next

            Call FreezeHeaderRow()

            ' The formatting below runs only when the grid has rows and Validation is not "Yes";
            ' the Then branch is empty. The Credit and Debit handling after End If runs in either
            ' case.
            If (DGV_LedVch_Summary.RowCount = 0) Or (Validation = "Yes") Then
            Else
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
                ' The "CDate('" prefix and "')" suffix added during parsing are removed from
                ' column A as partial matches, leaving the bare date text in each cell.
                Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                ' Hormonise Column Name as per FS Line Item
                Try
                    ' HormoniseColName takes no arguments, and any error from it is ignored. The
                    ' alignment steps after it address columns by the fixed letters A to G.
                    HormoniseColName()
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                ' Set Format for date in Column A
                Try
                    ' Column A is right-aligned, B to D left-aligned, and E to G right-aligned.
                    ' Each range is chosen by selecting row-2 cells and widening the selection to
                    ' whole columns.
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
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").EntireColumn.Select()
                    ' Columns F and G, the debit and credit columns in paste order, get the
                    ' "Comma" cell style. A failure is skipped by the Catch.
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception

                End Try
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                    Globals.ThisAddIn.Application.Selection.EntireRow.Select
                    ' Row 1 is left-aligned here, overriding the centring applied to it earlier.
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Catch ex As Exception

                End Try
                Try
                    ' Every row whose column D cell is blank is deleted. SpecialCells throws when
                    ' no blank cell exists, and the Catch absorbs that. Rows with an empty voucher
                    ' type survive, because parsing stored "-" for them.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("D").SpecialCells(XlCellType.xlCellTypeBlanks).EntireRow.Delete
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Catch ex As Exception

                End Try
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                    ' The sort belongs to the sheet named by LedgerName1, while its keys and range
                    ' come from Application.Range, which resolves against the active sheet. Rows
                    ' are ordered by column A, then D, then E, all ascending, with row 1 treated
                    ' as the header. Any failure is ignored and leaves the pasted order.
                    With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1)
                        .Sort.SortFields.Clear()
                        .Sort.SortFields.Add(key:=Globals.ThisAddIn.Application.Range("A2:A1048576"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                        .Sort.SortFields.Add(key:=Globals.ThisAddIn.Application.Range("D2:D1048576"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                        .Sort.SortFields.Add(key:=Globals.ThisAddIn.Application.Range("E2:E1048576"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                        With .Sort
                            .SetRange(Globals.ThisAddIn.Application.Range("A1:XFD1048576"))
                            .Header = XlYesNoGuess.xlYes
                            .MatchCase = False
                            .Orientation = Excel.Constants.xlBoth
                            .SortMethod = XlSortMethod.xlPinYin
                            .Apply()
                        End With
                    End With
                Catch ex As Exception

                End Try
                Try
                    ' ActShtName is set to the active sheet's name right before
                    ' AddingParentAndPrimaryGroup, which takes no arguments. Columns with the
                    ' group headers are then pruned below according to the same two checkboxes.
                    If (Chk_Parent.Checked = True) Or (Chk_PrimaryGroup.Checked = True) Then
                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        Globals.ThisAddIn.Application.ScreenUpdating = False
                        ' Call function to add Ledger Group (Parent) & Primary Group
                        ActShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                        AddingParentAndPrimaryGroup()
                    End If
                Catch ex As Exception

                End Try

                ' When the primary-group box is unchecked, the columns headed CorrLN_PrimaryGroup
                ' and LN_PrimaryGroup are removed. Each is found afresh in row 1 by whole-cell
                ' match, because deleting one column shifts every column to its right. If Find
                ' returns Nothing, calling Select on it throws and the Catch leaves the sheet as
                ' it is.
                If (Chk_PrimaryGroup.Checked = False) Then
                    ' Delete Primary Group Column
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select
                        Globals.ThisAddIn.Application.Selection.Find(What:="CorrLN_PrimaryGroup", After:=Globals.ThisAddIn.Application.ActiveCell _
                        , LookIn:=XlFindLookIn.xlFormulas, LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows _
                        , SearchDirection:=XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select
                        Dim CorrLN_PrimaryGroup As String = Globals.ThisAddIn.Application.Selection.Address
                        ' The found cell's address goes through REMOVEALPHA, and the result is
                        ' used on both sides of a column reference to delete that single column.
                        CorrLN_PrimaryGroup = REMOVEALPHA(CorrLN_PrimaryGroup)
                        Globals.ThisAddIn.Application.ActiveSheet.columns(CorrLN_PrimaryGroup & ":" & CorrLN_PrimaryGroup & "").Delete
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                    Catch ex As Exception

                    End Try
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select
                        Globals.ThisAddIn.Application.Selection.Find(What:="LN_PrimaryGroup", After:=Globals.ThisAddIn.Application.ActiveCell _
                        , LookIn:=XlFindLookIn.xlFormulas, LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows _
                        , SearchDirection:=XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select
                        Dim LN_PrimaryGroup As String = Globals.ThisAddIn.Application.Selection.Address
                        LN_PrimaryGroup = REMOVEALPHA(LN_PrimaryGroup)
                        Globals.ThisAddIn.Application.ActiveSheet.columns(LN_PrimaryGroup & ":" & LN_PrimaryGroup & "").Delete
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                    Catch ex As Exception

                    End Try
                End If
                ' Same lookup and deletion as the primary-group block, applied to the
                ' CorrLN_Parent and LN_Parent headers.
                If (Chk_Parent.Checked = False) Then
                    ' Delete Parent Column
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select
                        Globals.ThisAddIn.Application.Selection.Find(What:="CorrLN_Parent", After:=Globals.ThisAddIn.Application.ActiveCell _
                        , LookIn:=XlFindLookIn.xlFormulas, LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows _
                        , SearchDirection:=XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select
                        Dim CorrLN_Parent As String = Globals.ThisAddIn.Application.Selection.Address
                        CorrLN_Parent = REMOVEALPHA(CorrLN_Parent)
                        Globals.ThisAddIn.Application.ActiveSheet.columns(CorrLN_Parent & ":" & CorrLN_Parent & "").Delete
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                    Catch ex As Exception

                    End Try
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select
                        Globals.ThisAddIn.Application.Selection.Find(What:="LN_Parent", After:=Globals.ThisAddIn.Application.ActiveCell _
                        , LookIn:=XlFindLookIn.xlFormulas, LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows _
                        , SearchDirection:=XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select
                        Dim LN_Parent As String = Globals.ThisAddIn.Application.Selection.Address
                        LN_Parent = REMOVEALPHA(LN_Parent)
                        Globals.ThisAddIn.Application.ActiveSheet.columns(LN_Parent & ":" & LN_Parent & "").Delete
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                    Catch ex As Exception

                    End Try
                End If
                Try
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    ' AutoFilter is applied from A1 after all column deletions, so the filter
                    ' covers the final set of columns.
                    Globals.ThisAddIn.Application.Selection.AutoFilter
                Catch ex As Exception

                End Try

                Try
                    ' The fallback file loaded when a response failed to parse is deleted here,
                    ' but only on this path, where the grid has rows and Validation is not "Yes".
                    If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") = True Then
                        IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                    End If
                Catch ex As Exception

                End Try
            End If
            ' Start code to delete column Credit
            Try
                ' Every written row came from an entry with empty credit text, so the Credit
                ' column holds no amounts and is deleted. The Debit header is then renamed Amount.
                ' Both lookups use whole-cell matching in row 1, so a header that no longer reads
                ' exactly "Credit" or "Debit" is not found, and that step is skipped by its Catch.
                Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select
                Globals.ThisAddIn.Application.Selection.Find(What:="Credit", After:=Globals.ThisAddIn.Application.ActiveCell _
                , LookIn:=XlFindLookIn.xlFormulas, LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows _
                , SearchDirection:=XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select
                Dim Credit As String = Globals.ThisAddIn.Application.Selection.Address
                Credit = REMOVEALPHA(Credit)
                Globals.ThisAddIn.Application.ActiveSheet.columns(Credit & ":" & Credit & "").Delete
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select
                Globals.ThisAddIn.Application.Selection.Find(What:="Debit", After:=Globals.ThisAddIn.Application.ActiveCell _
                , LookIn:=XlFindLookIn.xlFormulas, LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows _
                , SearchDirection:=XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select
                Dim Debit As String = Globals.ThisAddIn.Application.Selection.Address
                Debit = REMOVEALPHA(Debit)
                ' Only the header cell of the Debit column changes. Its values stay as they were
                ' after parsing removed their minus signs.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Debit & "1").Select()
                Globals.ThisAddIn.Application.ActiveCell.formulaR1C1 = "Amount"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
            Catch ex As Exception

            End Try
            ' End code to delete column Credit
        End If
    End Sub

End Class
