Imports System
Imports System.Data
Imports System.Text.RegularExpressions


Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools.Excel
Imports Microsoft.Office.Interop
Imports WINCER_GRD
Imports System.Drawing
Imports System.Windows.Forms
Imports System.IO
Imports System.Data.OleDb


Partial Public Class Frm_Audit_Compliances
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The method takes no arguments and works only through form members. It reads the ledger list,
    ''' the year bounds, the two request options and the two group check boxes. It writes Ledger,
    ''' SelectedLedgerName, RequestXML, Validation, NoRecord_All and the grid.
    ''' </summary>
    Private Sub ListOfLedgersDetails4LedgersWithOutGST4Income()
        ' Screen updating is switched back on in this method only on the failure path at 573.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' DisplayAlerts is never set back to True in this method. It is set to False again before
        ' the scratch-sheet delete, the date clean-up and the group step, so sheet deletes and
        ' replaces run without confirmation prompts.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' The grid is cleared once, before the loop, so rows from all ledgers collect into one
        ' sheet.
        DGV_LedVch_Summary.Rows.Clear()
        ' Rows are added one by one with Rows.Add further down, which a DataGridView allows only
        ' while it has no data source, so any binding left from an earlier run is dropped here.
        DGV_LedVch_Summary.DataSource = Nothing
        ' The progress display started here is closed by EndProgressBar on each failure path and
        ' again once a ledger's response has been cleaned, after which processThread shows a
        ' per-ledger message.
        StartProgressBar1()
        ' xmresponse holds one ledger's response at a time. It is cleared and refilled from
        ' Response_TallyRequest for each request, then rewritten by each clean-up step before it
        ' is parsed.
        Dim xmresponse As String = Nothing
        ' RequestXML is cleared only here, once. Inside the loop it is reassigned only when one of
        ' the two request options is checked, and otherwise it keeps the value it last held, which
        ' is Nothing for the first ledger.
        RequestXML = Nothing
        ' Items are read as objects and turned into names with ToString. A pass can leave early
        ' through Continue For on an empty envelope, on a failed request, or on a failed parse or
        ' row step.
        For Each item As Object In Ary_LedgersUnderExpenseVouchers
            ' TargetLedgerName keeps the name exactly as listed and is what column B shows, while
            ' Ledger is the copy that gets escaped for the request.
            Dim TargetLedgerName As String = item.ToString
            ' Ledger is not declared in this method, so the escaped value it ends with is also
            ' what the progress message, the accent tests on the response and NoRecord_All see.
            Ledger = TargetLedgerName
            ' Each check below runs in turn, so every listed character found is replaced.
            If Ledger.Contains("&") Then
                Try
                    ' The name is spliced straight into the request XML, so a bare "&" would make
                    ' the request malformed. It is turned back into "&" only at 774, for display.
                    Ledger = Ledger.Replace("&", "&amp;")
                Catch ex As Exception

                End Try
            End If
            ' The "&" escape has to come first: "A&B<C" becomes "A&amp;B&lt;C", whereas escaping
            ' "<" first would turn the new "&lt;" into "&amp;lt;". This replace needs no Contains
            ' test, since Replace returns the text unchanged when "<" is absent. A ">" is left as
            ' it is, which XML allows in element text.
            Ledger = Ledger.Replace("<", "&lt;")
            If Ledger.Contains("""") Then
                Try
                    ' Double quotes are escaped, so the name sent is the stored ledger name.
                    Ledger = Ledger.Replace("""", "&quot;")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("Â") Then
                Try
                    ' Accented letters are sent as decimal character references, e.g. Â is code
                    ' point 194, giving "&#194;". The response branch at 270 keys off these same
                    ' references.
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
            ' The lowercase letters follow in the same order as the capitals. For the Latin-1
            ' letters the code is 32 above the capital (Â 194 and â 226). For the extended letters
            ' it is one above (Ĉ 264 and ĉ 265, Ẑ 7824 and ẑ 7825).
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
            ' SelectedLedgerName receives the escaped form, so a ledger listed as "A&B" is stored
            ' here as "A&amp;B".
            SelectedLedgerName = Ledger
            ' The request, the call and the empty-envelope test share one Catch. Any failure
            ' there, including a response of Nothing reaching Contains, is reported as no response
            ' received, and the ledger is skipped without being added to NoRecord_All.
            Try
                If Rb_TallyGateway.Checked = True Then
                    ' Both options build the same request. The period runs 01/04/gReMinVal to
                    ' 31/03/gReMaxVal, e.g. gReMinVal 2022 and gReMaxVal 2023 give 1 April 2022 to
                    ' 31 March 2023.
                    RequestXML =
                "<ENVELOPE>" & _
                "<HEADER>" & _
                        "<VERSION>1</VERSION>" & _
                        "<TALLYREQUEST>Export</TALLYREQUEST>" & _
                        "<TYPE>Data</TYPE>" & _
                        "<ID>Ledger Vouchers</ID>" & _
                     "</HEADER>" & _
                    "<BODY>" & _
                        "<DESC>" & _
                        "<STATICVARIABLES>" & _
                                "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & _
                                "<LEDGERNAME>" & Ledger & "</LEDGERNAME>" & _
                        "</STATICVARIABLES>" & _
                        "<TDL>" & _
                            "<TDLMESSAGE>" & _
                            "<REPORT NAME=""Ledger Vouchers"" ISMODIFY=""Yes"">" & _
                                     "<ADD> SET:ExplodeVNum :""Yes""</ADD>" & _
                                "<ADD> SET: ExplodeFlag :""No""</ADD>" & _
                                              "<ADD> SET: SVFROMDATE :""01/04/" & gReMinVal & """</ADD>" & _
                                              "<ADD> SET: SVTODATE :""31/03/" & gReMaxVal & """</ADD>" & _
                                    "<ADD> SET:ExplodeNarrFlag :""No""</ADD>" & _
                            "</REPORT>" & _
                            "</TDLMESSAGE>" & _
                        "</TDL>" & _
                        "</DESC>" & _
                    "</BODY>" & _
                    "</ENVELOPE>"

                ElseIf Rb_Custom.Checked = True Then
                    ' This option builds the same request text as the first one, so choosing
                    ' between the two does not change what is asked for here.
                    RequestXML =
                   "<ENVELOPE>" & _
                   "<HEADER>" & _
                           "<VERSION>1</VERSION>" & _
                           "<TALLYREQUEST>Export</TALLYREQUEST>" & _
                           "<TYPE>Data</TYPE>" & _
                           "<ID>Ledger Vouchers</ID>" & _
                        "</HEADER>" & _
                       "<BODY>" & _
                           "<DESC>" & _
                           "<STATICVARIABLES>" & _
                                   "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & _
                                   "<LEDGERNAME>" & Ledger & "</LEDGERNAME>" & _
                           "</STATICVARIABLES>" & _
                           "<TDL>" & _
                               "<TDLMESSAGE>" & _
                               "<REPORT NAME=""Ledger Vouchers"" ISMODIFY=""Yes"">" & _
                                        "<ADD> SET:ExplodeVNum :""Yes""</ADD>" & _
                                   "<ADD> SET: ExplodeFlag :""No""</ADD>" & _
                                                 "<ADD> SET: SVFROMDATE :""01/04/" & gReMinVal & """</ADD>" & _
                                                 "<ADD> SET: SVTODATE :""31/03/" & gReMaxVal & """</ADD>" & _
                                       "<ADD> SET:ExplodeNarrFlag :""No""</ADD>" & _
                               "</REPORT>" & _
                               "</TDLMESSAGE>" & _
                           "</TDL>" & _
                           "</DESC>" & _
                       "</BODY>" & _
                       "</ENVELOPE>"
                End If
                xmresponse = Nothing
                ' Response_TallyRequest is called with no arguments directly after RequestXML is
                ' set, and its result replaces xmresponse whole. Because the line before clears
                ' it, a call that raises leaves xmresponse as Nothing rather than the previous
                ' ledger's text.
                xmresponse = Response_TallyRequest()
                ' When the ledger name carried one of these accents, every "?" and every U+FFFD
                ' replacement character anywhere in the response becomes that one accent,
                ' including real question marks in narrations or other names.
                If Ledger.Contains("&#194;") Then
                    ' Only the first matching branch runs, and the tests go through the capitals
                    ' before the lowercase letters. A name holding both Â and ê therefore has
                    ' every "?" in the response turned into Â and none into ê.
                    Try
                        xmresponse = xmresponse.Replace("?", "Â")
                    Catch ex As Exception

                    End Try
                    ' These inner Try blocks matter only for a Nothing response. The Contains test
                    ' after the chain raises on it again, so control still ends in the outer
                    ' Catch.
                    Try
                        xmresponse = xmresponse.Replace("�", "Â")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#264;") Then
                    Try
                        xmresponse = xmresponse.Replace("?", "Ĉ")
                    Catch ex As Exception

                    End Try
                    Try
                        xmresponse = xmresponse.Replace("�", "Ĉ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#202;") Then
                    Try
                        xmresponse = xmresponse.Replace("?", "Ê")
                    Catch ex As Exception

                    End Try
                    Try
                        xmresponse = xmresponse.Replace("�", "Ê")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#284;") Then
                    Try
                        xmresponse = xmresponse.Replace("?", "Ĝ")
                    Catch ex As Exception

                    End Try
                    Try
                        xmresponse = xmresponse.Replace("�", "Ĝ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#292;") Then
                    Try
                        xmresponse = xmresponse.Replace("?", "Ĥ")
                    Catch ex As Exception

                    End Try
                    Try
                        xmresponse = xmresponse.Replace("�", "Ĥ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#206;") Then
                    Try
                        xmresponse = xmresponse.Replace("?", "Î")
                    Catch ex As Exception

                    End Try
                    Try
                        xmresponse = xmresponse.Replace("�", "Î")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#308;") Then
                    Try
                        xmresponse = xmresponse.Replace("?", "Ĵ")
                    Catch ex As Exception

                    End Try
                    Try
                        xmresponse = xmresponse.Replace("�", "Ĵ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#212;") Then
                    Try
                        xmresponse = xmresponse.Replace("?", "Ô")
                    Catch ex As Exception

                    End Try
                    Try
                        xmresponse = xmresponse.Replace("�", "Ô")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#348;") Then
                    Try
                        xmresponse = xmresponse.Replace("?", "Ŝ")
                    Catch ex As Exception

                    End Try
                    Try
                        xmresponse = xmresponse.Replace("�", "Ŝ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#219;") Then
                    Try
                        xmresponse = xmresponse.Replace("?", "Û")
                    Catch ex As Exception

                    End Try
                    Try
                        xmresponse = xmresponse.Replace("�", "Û")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#372;") Then
                    Try
                        xmresponse = xmresponse.Replace("?", "Ŵ")
                    Catch ex As Exception

                    End Try
                    Try
                        xmresponse = xmresponse.Replace("�", "Ŵ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#374;") Then
                    Try
                        xmresponse = xmresponse.Replace("?", "Ŷ")
                    Catch ex As Exception

                    End Try
                    Try
                        xmresponse = xmresponse.Replace("�", "Ŷ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#7824;") Then
                    Try
                        xmresponse = xmresponse.Replace("?", "Ẑ")
                    Catch ex As Exception

                    End Try
                    Try
                        xmresponse = xmresponse.Replace("�", "Ẑ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#226;") Then
                    Try
                        xmresponse = xmresponse.Replace("?", "â")
                    Catch ex As Exception

                    End Try
                    Try
                        xmresponse = xmresponse.Replace("�", "â")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#265;") Then
                    Try
                        xmresponse = xmresponse.Replace("?", "ĉ")
                    Catch ex As Exception

                    End Try
                    Try
                        xmresponse = xmresponse.Replace("�", "ĉ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#234;") Then
                    Try
                        xmresponse = xmresponse.Replace("?", "ê")
                    Catch ex As Exception

                    End Try
                    Try
                        xmresponse = xmresponse.Replace("�", "ê")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#285;") Then
                    Try
                        xmresponse = xmresponse.Replace("?", "ĝ")
                    Catch ex As Exception

                    End Try
                    Try
                        xmresponse = xmresponse.Replace("�", "ĝ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#293;") Then
                    Try
                        xmresponse = xmresponse.Replace("?", "ĥ")
                    Catch ex As Exception

                    End Try
                    Try
                        xmresponse = xmresponse.Replace("�", "ĥ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#238;") Then
                    Try
                        xmresponse = xmresponse.Replace("?", "î")
                    Catch ex As Exception

                    End Try
                    Try
                        xmresponse = xmresponse.Replace("�", "î")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#309;") Then
                    Try
                        xmresponse = xmresponse.Replace("?", "ĵ")
                    Catch ex As Exception

                    End Try
                    Try
                        xmresponse = xmresponse.Replace("�", "ĵ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#244;") Then
                    Try
                        xmresponse = xmresponse.Replace("?", "ô")
                    Catch ex As Exception

                    End Try
                    Try
                        xmresponse = xmresponse.Replace("�", "ô")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#349;") Then
                    Try
                        xmresponse = xmresponse.Replace("?", "ŝ")
                    Catch ex As Exception

                    End Try
                    Try
                        xmresponse = xmresponse.Replace("�", "ŝ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#251;") Then
                    Try
                        xmresponse = xmresponse.Replace("?", "û")
                    Catch ex As Exception

                    End Try
                    Try
                        xmresponse = xmresponse.Replace("�", "û")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#373;") Then
                    Try
                        xmresponse = xmresponse.Replace("?", "ŵ")
                    Catch ex As Exception

                    End Try
                    Try
                        xmresponse = xmresponse.Replace("�", "ŵ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#375;") Then
                    Try
                        xmresponse = xmresponse.Replace("?", "ŷ")
                    Catch ex As Exception

                    End Try
                    Try
                        xmresponse = xmresponse.Replace("�", "ŷ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#7825;") Then
                    Try
                        xmresponse = xmresponse.Replace("?", "ẑ")
                    Catch ex As Exception

                    End Try
                    Try
                        xmresponse = xmresponse.Replace("�", "ẑ")
                    Catch ex As Exception

                    End Try
                Else
                    ' With no recognised accent, every "?" is removed, but U+FFFD characters are
                    ' left as they are. A Nothing response raises here and lands in the Catch at
                    ' 571.
                    xmresponse = xmresponse.Replace("?", "")
                End If
                ' An empty envelope means no vouchers for the period. The ledger is skipped
                ' without being added to NoRecord_All.
                If xmresponse.Contains("<ENVELOPE></ENVELOPE>") Then
                    ' Validation holds only the latest ledger's outcome, because each non-empty
                    ' response sets it back to No and the filled-grid branch sets No again after
                    ' the loop.
                    Validation = "Yes"
                    Continue For
                Else
                    Validation = "No"
                    Try
                        ' Errors from HttpReplace are swallowed, so processing of the ledger
                        ' continues whether or not it succeeds.
                        HttpReplace()
                    Catch ex As Exception

                    End Try
                End If

            Catch ex As Exception
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                ' The dialog appears once per failed ledger, so with no response arriving, a list
                ' of ten ledgers raises ten dialogs before the sheet step is reached. Screen
                ' updating is switched on here and stays on for the ledgers that follow.
                MessageBox.Show("No response received from Tally", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                EndProgressBar()
                Continue For
            End Try
            ' HttpReplace also runs at 565 for non-empty responses, so it runs twice for those.
            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            Dim SetInTally As String = Nothing

            SetInTally = RTxt_XML.Text
            SetInTally = xmresponse
            ' The user's clipboard content is replaced here and cleared at 619.
            System.Windows.Forms.Clipboard.SetText(SetInTally)
            Dim nNewSheet4DisplayResponse1 As Object
            ' The added sheet becomes active. The delete at 627 relies on it still being the
            ' active sheet, and DisplayAlerts off stops Excel from asking to confirm.
            nNewSheet4DisplayResponse1 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Try
                Try
                    ' CR and LF become spaces so the string patterns below match across line
                    ' breaks. The six-space gap expected at 606 is made up of these replacements
                    ' plus the server's indentation.
                    SetInTally = SetInTally.Replace(Chr(13), " ")
                Catch ex As Exception

                End Try
                Try
                    SetInTally = SetInTally.Replace(Chr(10), " ")
                Catch ex As Exception

                End Try
                If SetInTally.Contains("<DSPVCHDATE></DSPVCHDATE>") Then
                    ' Removing empty dates keeps them out of VoucherDate, whose Count drives the
                    ' row loop at 762.
                    SetInTally = SetInTally.Replace("<DSPVCHDATE></DSPVCHDATE>", "")
                End If
                ' A placeholder narration element is appended after each closing credit tag. A
                ' voucher line with no narration therefore still gets one VCHLEDNARREXPLOSION
                ' element right after its credit amount.
                If SetInTally.Contains("</DSPVCHCRAMT>") Then
                    SetInTally = SetInTally.Replace("</DSPVCHCRAMT>", "</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>")
                End If
                ' Where a real narration already followed the credit amount after a six-space gap,
                ' the placeholder just inserted is taken out again. For example, "</DSPVCHCRAMT>
                ' <VCHLEDNARREXPLOSION>Rent" first gains the empty pair and is then restored, so
                ' only lines without a narration keep the placeholder.
                If SetInTally.Contains("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>") Then
                    SetInTally = SetInTally.Replace("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>", "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>")
                End If
            Catch ex As Exception

            End Try
            ' The patched text replaces xmresponse. If any step in the block above raised,
            ' SetInTally keeps the patches made before that step and the later ones are skipped.
            xmresponse = SetInTally
            Try
                ' Every literal double quote is removed and both ends are trimmed, so a narration
                ' reading 5" pipe comes out as 5 pipe.
                xmresponse = xmresponse.Replace("""", "").Trim
            Catch ex As Exception

            End Try
            Try
                System.Windows.Forms.Clipboard.Clear()

            Catch ex As Exception

            End Try
            Try
                With Globals.ThisAddIn.Application
                    .DisplayAlerts = False
                    Globals.ThisAddIn.Application.ActiveSheet.Delete
                End With
            Catch ex As Exception

            End Try

            EndProgressBar()

            ' The message shows the escaped name, so a ledger listed as "A&B" appears here as
            ' "A&amp;B".
            WINCER_PF.processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")
            ' In Visual Basic, a string compared with = to Nothing is also equal when it is empty,
            ' so both a Nothing and an empty response skip the regex step.
            If xmresponse = Nothing Then
                EndProgressBar()
            Else
                Try
                    Dim input As String = xmresponse
                    ' Runs after the literal quotes were stripped at 614 and removes encoded line
                    ' breaks and &quot; entities as well.
                    Dim newLineRegex As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    ' The alternation tries the pair first, so "a&#13;&#10;b" loses both
                    ' references in one match and becomes "ab", with no space left between the two
                    ' parts.
                    Dim result As String = newLineRegex.Replace(input, "")

                    xmresponse = result
                Catch ex As Exception

                End Try
            End If

            Try
                ' Chr(5) is a control character that XML 1.0 does not allow, so it must be gone
                ' before Load.
                xmresponse = xmresponse.Replace(Chr(5), " ")
            Catch ex As Exception

            End Try

            Try
                ' The document is rebuilt for each ledger, so nodes from one response never mix
                ' with those of the next.
                Dim doc1 As New System.Xml.XmlDocument()
                Try
                    ' If the text does not parse, the document is loaded from test_Db.XML instead.
                    ' If that load also fails, the outer Catch records the ledger and moves on.
                    doc1.Load(New StringReader(xmresponse))
                Catch ex As Exception
                    ' The fallback path is fixed, so the document loaded is whatever test_Db.XML
                    ' under pfFolderPath holds when Load runs, and GetNewXMLFile is called on the
                    ' same text just before.
                    GetNewXMLFile(xmresponse)
                    doc1.Load(pfFolderPath & "\WINCER\T_CAAT\" & "test_Db.XML")
                End Try
                Try
                    xmresponse = xmresponse.Replace("&amp:", "&")
                Catch ex As Exception

                End Try
                ' The absolute path "/ENVELOPE" yields the root element only when it is named
                ' ENVELOPE, so the list has at most one node. If the root has another name, the
                ' list is empty, and the ledger adds no rows and raises no error.
                Dim Node1 As System.Xml.XmlNodeList = doc1.DocumentElement.SelectNodes("/ENVELOPE")
                Dim DSPVCHDATE As String = Nothing
                Dim aryDSPVCHDATE As New ArrayList

                Dim DSPVCHLEDACCOUNT As String = Nothing
                Dim aryDSPVCHLEDACCOUNT As New ArrayList

                Dim DSPVCHTYPE As String = Nothing
                Dim aryDSPVCHTYPE As New ArrayList

                Dim DSPEXPLVCHNUMBER As String = Nothing
                Dim aryExplvchnumber As New ArrayList

                Dim DSPVCHDRAMT As String = Nothing
                Dim aryDSPVCHDRAMT As New ArrayList
                Dim DSPVCHCRAMT As String = Nothing
                Dim aryDSPVCHCRAMT As New ArrayList
                For Each Node As System.Xml.XmlNode In Node1

                    Dim I As Integer = 0
                    ' Relative paths select only direct children of ENVELOPE. Each field is
                    ' therefore read as a flat run of sibling elements in document order, not
                    ' grouped per voucher.
                    Dim VoucherDate As System.Xml.XmlNodeList = Node.SelectNodes("DSPVCHDATE")
                    For Each vchno As System.Xml.XmlNode In VoucherDate
                        Try
                            DSPVCHDATE = vchno.InnerText
                            ' The date is kept as wrapped text through the grid and the clipboard
                            ' paste. The wrapper is stripped inside Excel at 888-889, and that
                            ' Replace re-enters each cell, so Excel reads the bare date then.
                            DSPVCHDATE = "CDate('" & DSPVCHDATE & "')"
                            aryDSPVCHDATE.Add(DSPVCHDATE)
                        Catch ex As Exception

                        End Try
                    Next
                    ' An empty account adds an empty string, so this list grows by one entry for
                    ' each node whatever its text.
                    Dim LedgerAc As System.Xml.XmlNodeList = Node.SelectNodes("DSPVCHLEDACCOUNT")
                    For Each led As System.Xml.XmlNode In LedgerAc

                        Try

                            DSPVCHLEDACCOUNT = led.InnerText
                            aryDSPVCHLEDACCOUNT.Add(DSPVCHLEDACCOUNT)
                        Catch ex As Exception

                        End Try
                    Next
                    Dim Dateee As System.Xml.XmlNodeList = Node.SelectNodes("DSPVCHTYPE")
                    For Each DT As System.Xml.XmlNode In Dateee
                        Try
                            ' Empty types become "-" so each node still adds one entry. Blank
                            ' column D cells deleted at 929 can therefore only come from missing
                            ' entries.
                            If DT.InnerText <> "" Then
                                DSPVCHTYPE = DT.InnerText
                            Else
                                DSPVCHTYPE = "-"
                            End If
                            aryDSPVCHTYPE.Add(DSPVCHTYPE)
                        Catch ex As Exception

                        End Try
                    Next
                    ' An empty voucher number gets the same "-" placeholder as an empty type,
                    ' which keeps one entry per node.
                    Dim EXPLVCHNUMBER As System.Xml.XmlNodeList = Node.SelectNodes("DSPEXPLVCHNUMBER")
                    For Each Expl As System.Xml.XmlNode In EXPLVCHNUMBER
                        Try

                            If Expl.InnerText <> "" Then
                                DSPEXPLVCHNUMBER = Expl.InnerText
                                ' Drops the first 6 characters, trims, then drops the last one,
                                ' e.g. a 12-character value keeps at most the 5 in between. Values
                                ' under 7 characters make Remove throw, and the text reached so far
                                ' is added instead, so this list stays as long as aryDSPVCHDATE.
                                DSPEXPLVCHNUMBER = DSPEXPLVCHNUMBER.Remove(0, 6)
                                DSPEXPLVCHNUMBER = DSPEXPLVCHNUMBER.Trim()
                                DSPEXPLVCHNUMBER = DSPEXPLVCHNUMBER.Remove(DSPEXPLVCHNUMBER.Length - 1)
                            Else
                                DSPEXPLVCHNUMBER = "-"
                            End If
                            aryExplvchnumber.Add(DSPEXPLVCHNUMBER)
                        Catch ex As Exception
                            aryExplvchnumber.Add(DSPEXPLVCHNUMBER)
                        End Try
                    Next

                    Dim DSPVCHDRAMT_List As System.Xml.XmlNodeList = Node.SelectNodes("DSPVCHDRAMT")
                    For Each VchDrAmt As System.Xml.XmlNode In DSPVCHDRAMT_List
                        Try

                            DSPVCHDRAMT = VchDrAmt.InnerText
                            ' Minus signs are stripped only from debit amounts, e.g. "-1500.00"
                            ' becomes "1500.00". Credit amounts keep theirs.
                            DSPVCHDRAMT = DSPVCHDRAMT.Replace("-", "")
                            aryDSPVCHDRAMT.Add(DSPVCHDRAMT)
                        Catch ex As Exception

                        End Try
                    Next
                    Dim DSPVCHCRAMT_List As System.Xml.XmlNodeList = Node.SelectNodes("DSPVCHCRAMT")
                    For Each VchCrAmt As System.Xml.XmlNode In DSPVCHCRAMT_List
                        Try

                            DSPVCHCRAMT = VchCrAmt.InnerText
                            aryDSPVCHCRAMT.Add(DSPVCHCRAMT)
                        Catch ex As Exception

                        End Try
                    Next
                    ' Every list is read by the same index I, so the nth date, account, type,
                    ' number, debit and credit are taken to belong to the same voucher. An index
                    ' past a shorter list raises in the per-cell Try blocks and leaves that cell
                    ' blank. At 763 it reaches the outer Catch instead: the ledger goes to
                    ' NoRecord_All, and rows already added for it stay in the grid.
                    For I = 0 To VoucherDate.Count - 1
                        ' The contra account is lower-cased only for the gst test, and the grid
                        ' shows it in its original case.
                        Dim VchLedger As String = LCase(aryDSPVCHLEDACCOUNT(I).ToString)
                        ' A case-insensitive substring test, so any contra ledger with "gst"
                        ' anywhere in its name is skipped, e.g. "Output CGST".
                        If VchLedger.Contains("gst") = True Then
                            Continue For
                        End If
                        ' Each cell of the new row is addressed through RowCount - 1, the index of
                        ' the last row in the grid.
                        DGV_LedVch_Summary.Rows.Add()
                        Try
                            ' Column A receives the CDate wrapper text, not a date value, so the
                            ' grid and the clipboard carry it as plain text.
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(0).Value = aryDSPVCHDATE(I)
                        Catch ex As Exception

                        End Try
                        Try
                            ' Column B takes the name as listed, before escaping. Only &amp; is
                            ' undone in Ledger itself, so NoRecord_All at 807 may get either form.
                            Ledger = Ledger.Replace("&amp;", "&")
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(1).Value = TargetLedgerName
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(2).Value = aryDSPVCHLEDACCOUNT(I)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(3).Value = aryDSPVCHTYPE(I)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(4).Value = aryExplvchnumber(I)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(5).Value = aryDSPVCHDRAMT(I)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(6).Value = aryDSPVCHCRAMT(I)
                        Catch ex As Exception

                        End Try
                    Next
                Next
            Catch ex As Exception
                ' A failed ledger is recorded and the loop moves to the next one.
                NoRecord_All.Add(Ledger)
                EndProgressBar()
                Continue For
            End Try
        Next
        ' Rows are added only inside the voucher loop, so a count of zero means no ledger produced
        ' a row. Each ledger was then empty, failed, or held only gst contra accounts.
        If DGV_LedVch_Summary.RowCount = 0 Then
            EndProgressBar()
            Dim nNewSheet4DisplayResponse As Object
            ' Passing the active sheet as the second argument places the new sheet after it. The
            ' new sheet becomes active, and the later ActiveSheet calls in this branch address it.
            nNewSheet4DisplayResponse = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim tfilename1 As String = GFName
            Try
                SheetFileName = ListOfSheetNames(tfilename1)
                ' Excel rejects names over 31 characters or already in use. The Catch then leaves
                ' the sheet under its default name.
                Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' Plain text written through FormulaR1C1 is stored as a constant, so A1 holds the
            ' words themselves.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.Selection.Font.Bold = True
            ' This branch ends here. The paste, formatting, sorting, group-column and file
            ' clean-up steps below run only when the grid has rows.
            Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
        Else
            Validation = "No"
            Dim nNewSheet4DisplayResponse As Object
            nNewSheet4DisplayResponse = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim tfilename12 As String = GFName
            Try
                SheetFileName = ListOfSheetNames(tfilename12)
                Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
            Catch ex As Exception
            End Try
            Try
                Delimiters()
            Catch ex As Exception

            End Try
            Dim Col As Integer = 0
            ' Later steps address columns by letter: A date, D type, E number, F and G amounts,
            ' matching grid cells 0, 3, 4, 5 and 6. Reordering grid columns shifts all of them.
            For Col = 0 To DGV_LedVch_Summary.Columns.Count - 1
                ' Row 1 gets one header per grid column, in grid order; with seven columns, the
                ' headers fill A1 to G1.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, Col + 1) = DGV_LedVch_Summary.Columns(Col).HeaderText.ToString
            Next
            Dim objSheet As Object
            objSheet = Globals.ThisAddIn.Application.ActiveSheet
            Dim objSheet1 As Object
            objSheet1 = objSheet
            objSheet1.Range("A1").EntireRow.Font.Bold = True
            DGV_LedVch_Summary.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            ' SelectAll is needed because GetClipboardContent copies only selected cells. With
            ' header text disabled, the copied text holds just the data rows, tab-separated, one
            ' line per row.
            DGV_LedVch_Summary.SelectAll()
            ' Grid rows go through the clipboard without headers and are pasted from row 2. With 7
            ' columns and 50 rows, the target spans rows 2 to 51.
            Dim DGV As String = TryCast(DGV_LedVch_Summary.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
            ' Putting that text back as Unicode text lets Excel's paste split each line at tabs
            ' into cells, so a line "a<tab>b" fills two adjacent cells.
            Clipboard.SetText(DGV, TextDataFormat.UnicodeText)
            ' The end column letter comes from ConvertToLetter applied to the grid's column count.
            objSheet1.Range("A2:" & ConvertToLetter(DGV_LedVch_Summary.ColumnCount) & DGV_LedVch_Summary.RowCount + 1).Select()
            objSheet1.Paste()
            ' The clipboard is cleared right after the paste, so the copied rows do not stay there
            ' once the sheet holds them.
            Clipboard.Clear()
            objSheet1 = Nothing
            releaseObject1(objSheet)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            ' With row 2 selected, FreezePanes freezes everything above it, which keeps the header
            ' row in view while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            ' Each used column has already been auto-fitted. A column whose fitted width exceeds
            ' 80 is capped at 80 and wrapped, so an account column fitted to 120 ends at 80 with
            ' wrapped text.
            For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select()
                ' Columns wider than 80 are capped and wrapped instead.
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select()
            Next
            FreezeHeaderRow()
            If DGV_LedVch_Summary.RowCount = 0 Or Validation = "Yes" Then
                Exit Sub
            End If

            Globals.ThisAddIn.Application.DisplayAlerts = False

            Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
            ' Both replaces use xlPart on column A. "CDate('x')" loses its prefix in the first
            ' pass and its closing "')" in the second, leaving x.
            Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Try
                HormoniseColName()
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            Try
                ' Each row-2 range is widened to whole columns before alignment is set: A right, B
                ' to D left, E to G right. These settings override the left alignment set on the
                ' used range earlier.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:D2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Range("E2:G2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").EntireColumn.Select()
                ' Columns F and G, the debit and credit amounts, take Excel's built-in Comma
                ' style. It is applied to whole columns, so it covers every row the later delete
                ' and sort leave behind.
                Globals.ThisAddIn.Application.Selection.Style = "Comma"

            Catch ex As Exception

            End Try
            Try
                ' Row 1 is set back to left alignment, replacing the centring applied to the
                ' header row earlier.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try
            Try

                ' SpecialCells raises when no blank cells exist. The Catch covers that case.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("D").SpecialCells(XlCellType.xlCellTypeBlanks).EntireRow.Delete()
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' The sort goes through the sheet named by LedgerName1, while the keys and range
                ' come from the active sheet. Excel requires both on the same sheet, and otherwise
                ' Apply raises and the data stays unsorted.
                With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort
                    ' A worksheet's Sort object keeps its fields from any earlier sort, so they
                    ' are cleared before the three keys are added. Without the clear, the new keys
                    ' would be appended after the old ones.
                    .SortFields.Clear()
                    ' The keys apply in the order they are added: date, then type, then number.
                    ' Two rows with the same date are ordered by type, and two with the same date
                    ' and type are ordered by number.
                    .SortFields.Add(
                        Key:=Globals.ThisAddIn.Application.Range("A2:A1048576"),
                        SortOn:=XlSortOn.xlSortOnValues,
                        Order:=XlSortOrder.xlAscending,
                        DataOption:=XlSortDataOption.xlSortNormal)
                    .SortFields.Add(
                        Key:=Globals.ThisAddIn.Application.Range("D2:D1048576"),
                        SortOn:=XlSortOn.xlSortOnValues,
                        Order:=XlSortOrder.xlAscending,
                        DataOption:=XlSortDataOption.xlSortNormal)
                    .SortFields.Add(
                         Key:=Globals.ThisAddIn.Application.Range("E2:E1048576"),
                         SortOn:=XlSortOn.xlSortOnValues,
                         Order:=XlSortOrder.xlAscending,
                         DataOption:=XlSortDataOption.xlSortNormal)
                    ' The whole grid of 16384 columns by 1048576 rows, with row 1 treated as the
                    ' header.
                    .SetRange(Globals.ThisAddIn.Application.Range("A1:XFD1048576"))
                    ' With Header set to yes, row 1 stays in place and is not sorted among the
                    ' data.
                    .Header = XlYesNoGuess.xlYes
                    .MatchCase = False
                    .Orientation = Microsoft.Office.Interop.Excel.Constants.xlBoth
                    ' The PinYin method only changes the order of Chinese text.
                    .SortMethod = XlSortMethod.xlPinYin
                    .Apply()
                End With

            Catch ex As Exception

            End Try
            Try
                ' ActShtName is set before AddingParentAndPrimaryGroup runs.
                If Chk_Parent.Checked = True Or Chk_PrimaryGroup.Checked = True Then
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    ActShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                    AddingParentAndPrimaryGroup()
                End If
            Catch ex As Exception

            End Try
            ' Column removal runs after the group step and depends only on the check boxes. For
            ' each unchecked box, its pair of columns is looked up by header text and deleted,
            ' while a checked box keeps its columns.
            If Chk_PrimaryGroup.Checked = False Then
                Try
                    ' Find searches only the selected row 1, and xlFormulas matches the header
                    ' text as entered in the cell.
                    Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                    ' xlWhole matching keeps "LN_PrimaryGroup" from matching
                    ' "CorrLN_PrimaryGroup". When a header is absent, Find returns Nothing, Select
                    ' raises, and the Catch skips the delete.
                    Globals.ThisAddIn.Application.Selection.Find(What:="CorrLN_PrimaryGroup", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas, LookAt _
                 :=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, SearchDirection _
                        :=XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
                    Dim StockGroup As String = Globals.ThisAddIn.Application.Selection.Address
                    ' The result serves as both ends of a single-column range.
                    StockGroup = REMOVEALPHA(StockGroup)
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(StockGroup & ":" & StockGroup & "").Delete()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()


                Catch ex As Exception

                End Try
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                    ' The lookup is repeated rather than reusing the earlier position, because
                    ' deleting a column shifts every column to its right one place left.
                    Globals.ThisAddIn.Application.Selection.Find(What:="LN_PrimaryGroup", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas, LookAt _
                        :=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, SearchDirection _
                        :=XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
                    Dim StockGroup As String = Globals.ThisAddIn.Application.Selection.Address
                    StockGroup = REMOVEALPHA(StockGroup)
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(StockGroup & ":" & StockGroup & "").Delete()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                Catch ex As Exception

                End Try
            End If
            If Chk_Parent.Checked = False Then
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                    ' Same lookup as above, for the parent columns. A missing header leaves the
                    ' sheet unchanged.
                    Globals.ThisAddIn.Application.Selection.Find(What:="CorrLN_Parent", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas, LookAt _
                    :=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, SearchDirection _
                        :=XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
                    Dim StockGroup As String = Globals.ThisAddIn.Application.Selection.Address
                    StockGroup = REMOVEALPHA(StockGroup)
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(StockGroup & ":" & StockGroup & "").Delete()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                Catch ex As Exception

                End Try
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                    Globals.ThisAddIn.Application.Selection.Find(What:="LN_Parent", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas, LookAt _
                         :=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, SearchDirection _
                        :=XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
                    Dim StockGroup As String = Globals.ThisAddIn.Application.Selection.Address
                    StockGroup = REMOVEALPHA(StockGroup)
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(StockGroup & ":" & StockGroup & "").Delete()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                Catch ex As Exception

                End Try
            End If
            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                ' A header filter is applied on row 1.
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception

            End Try

            Try
                ' The fallback file is deleted only when rows were found. After a run with no
                ' rows, it stays on disk.
                If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & "test_Db.XML") = True Then
                    System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\" & "test_Db.XML")
                End If
            Catch ex As Exception

            End Try
        End If
    End Sub

End Class
