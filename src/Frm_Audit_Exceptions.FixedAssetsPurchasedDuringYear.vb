' Builds an Excel sheet of the vouchers posted to each fixed-asset ledger. For each name in
' Ary_FixedAssetsPurchasedDuringYearLedgers, the method escapes the name, builds an XML export
' request for that ledger's vouchers between 1 April of gReMinVal and 31 March of gReMaxVal, and
' reads the reply from Response_TallyRequest. The list is only read here;
' FixedAssetsPurchaseDuringYear4Ledgers fills it from the ledgers whose primary group is 'Fixed
' Assets'. Each reply is patched for accented letters and stray codes, parsed as XML, and turned
' into one row of the six-column grid DGV_CashDetails per ledger entry. After all ledgers are
' read, the amounts are cut down to digits and dots, and the grid goes through the clipboard into
' a new worksheet. The sheet is then formatted and filtered so that only rows with an amount in
' column E remain, and column F is removed.
Imports System.ComponentModel
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Xml
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports WINCER_PF

Partial Public Class Frm_Audit_Exceptions
    Inherits System.Windows.Forms.Form

    Private Sub FixedAssetsPurchasedDuringYear()
        ' Both Excel settings are switched off for the whole run. In this method DisplayAlerts is
        ' set back to True only in the final error handler, and ScreenUpdating only in the two
        ' error handlers. The no-records exit and the normal exit leave both settings as they are.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' DataSource is cleared first because Rows.Clear throws on a data-bound grid. Clearing
        ' also stops rows from an earlier run carrying into this one.
        DGV_CashDetails.DataSource = Nothing
        DGV_CashDetails.Rows.Clear()
        ' Any exception that no inner handler catches reaches the outer Catch at the end of this
        ' Try. That Catch restores both Excel settings, calls EndProgressBar and shows 'Error:'
        ' with the message. It then exits before the EmpRow, filter and column steps.
        Try
            ' StartProgressBar1 is called once per run. EndProgressBar is called after each
            ' ledger's request and again on each exit path.
            StartProgressBar1()

            ' Holds only the current ledger's response text. It is set back to Nothing right
            ' before each request.
            Dim xVLevelVouchers As String = Nothing
            ' RequestXML and Ledger are not declared in this method, so their values persist after
            ' it returns. The same holds for SheetFileName and GFName further down.
            RequestXML = Nothing
            ' Each item is taken as Object and turned into text with ToString. The original item
            ' stays in pLedger, so the per-ledger error message can show the name before escaping.
            ' An empty list adds no rows and leads straight to the no-records sheet.
            For Each pLedger As Object In Ary_FixedAssetsPurchasedDuringYearLedgers
                ' From here on, Ledger holds the escaped form of the name. The request, the
                ' progress message and the letter-restoring checks all use that form. For example,
                ' 'Plant & Machinery' becomes 'Plant &amp; Machinery'.
                Ledger = pLedger.ToString()
                ' Each check below runs in turn, so every listed character found is replaced. "&"
                ' becomes "&amp;" so the name can sit inside the XML request. Double quotes are
                ' removed because the name is wrapped in quotes inside CHILDOF. Each listed
                ' accented letter becomes a numeric character reference, for example "Â" becomes
                ' "&#194;".
                If Ledger.Contains("&") Then
                    Try
                        ' The '&' step has to run before the accented letters, because those
                        ' replacements add '&' characters of their own. If it ran later, 'Â' would
                        ' end up as '&amp;#194;', and the check after the request would no longer
                        ' find '&#194;'.
                        Ledger = Ledger.Replace("&", "&amp;")
                    Catch ex As Exception
                    End Try
                End If
                If Ledger.Contains("""") Then
                    Try
                        ' Quote marks are dropped rather than escaped, and they are never put
                        ' back. A name written as Plant "A" is therefore sent as Plant A.
                        Ledger = Ledger.Replace("""", "")
                    Catch ex As Exception
                    End Try
                End If
                If Ledger.Contains("Â") Then
                    Try
                        ' The number in each reference is the decimal code point of the letter.
                        ' Each listed letter is therefore sent as plain ASCII digits inside an XML
                        ' character reference.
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
                ' '<' and '>' are escaped last. None of the earlier replacements produce either
                ' sign, and the '&' in '&lt;' and '&gt;' is added after the '&' step, so it is not
                ' escaped twice. For example, 'Plant <Old>' is sent as 'Plant &lt;Old&gt;'.
                Ledger = Ledger.Replace("<", "&lt;").Replace(">", "&gt;")
                ' Any failure in this block, whether building the request or fetching the
                ' response, goes to its Catch. That Catch ends the whole method rather than
                ' skipping the ledger. The small Try blocks around the letter restore and
                ' HttpReplace keep their own failures from reaching it.
                Try
                    ' The period runs from 01/04 of gReMinVal to 31/03 of gReMaxVal, written
                    ' day/month/year and wrapped in quote marks inside each date element. With
                    ' gReMinVal 2022 and gReMaxVal 2023, the request asks for 01/04/2022 to
                    ' 31/03/2023. The escaped Ledger sits in quote marks inside CHILDOF, and FETCH
                    ' lists the voucher fields to return.
                    If Rb_TallyGateway.Checked = True Then
                        ' Both options build the same request. If neither option is checked,
                        ' RequestXML keeps its value: Nothing for the first ledger, or the
                        ' previous ledger's request after that.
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
                                    "<SVFROMDATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Chr(34) & "01/04/" & gReMinVal & Chr(34) & "</SVFROMDATE>" & _
                                    "<SVTODATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Chr(34) & "31/03/" & gReMaxVal & Chr(34) & "</SVTODATE>" & _
                                    "</STATICVARIABLES>" & _
                                    "<TDL>" & _
                                    "<TDLMESSAGE>" & _
                                    "<COLLECTION NAME=" & Chr(34) & "Vouchers of Party" & Chr(34) & " ISMODIFY=" & Chr(34) & "No" & Chr(34) & ">" & _
                                    "<TYPE>VOUCHERS:LEDGER</TYPE>" & _
                                    "<CHILDOF>" & Chr(34) & Ledger & Chr(34) & "</CHILDOF>" & _
                                    "<FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH>" & _
                                    "</COLLECTION>" & _
                                    "</TDLMESSAGE>" & _
                                    "</TDL>" & _
                                    "</DESC>" & _
                                    "</BODY>" & _
                                "</ENVELOPE>"
                    ElseIf Rb_Custom.Checked = True Then
                        ' This branch is tested only when the first option is not checked. Its
                        ' text matches the first branch field for field, so any change to the
                        ' request has to be made in both places.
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
                                        "<SVFROMDATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Chr(34) & "01/04/" & gReMinVal & Chr(34) & "</SVFROMDATE>" & _
                                        "<SVTODATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Chr(34) & "31/03/" & gReMaxVal & Chr(34) & "</SVTODATE>" & _
                                        "</STATICVARIABLES>" & _
                                        "<TDL>" & _
                                        "<TDLMESSAGE>" & _
                                        "<COLLECTION NAME=" & Chr(34) & "Vouchers of Party" & Chr(34) & " ISMODIFY=" & Chr(34) & "No" & Chr(34) & ">" & _
                                        "<TYPE>VOUCHERS:LEDGER</TYPE>" & _
                                        "<CHILDOF>" & Chr(34) & Ledger & Chr(34) & "</CHILDOF>" & _
                                        "<FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH>" & _
                                        "</COLLECTION>" & _
                                        "</TDLMESSAGE>" & _
                                        "</TDL>" & _
                                        "</DESC>" & _
                                        "</BODY>" & _
                                    "</ENVELOPE>"
                    End If
                    ' The response is cleared right before the call, so the text handled
                    ' afterwards always comes from this ledger's request.
                    xVLevelVouchers = Nothing
                    ' Response_TallyRequest takes no arguments. The request built above is left in
                    ' RequestXML just before the call, and the returned text is all that the rest
                    ' of this iteration reads.
                    xVLevelVouchers = Response_TallyRequest()
                    Try
                        If Ledger.Contains("&#194;") Then
                            Try
                                ' The test reads the escaped Ledger. It therefore looks for the
                                ' reference text that the escaping step wrote, not for the letter
                                ' itself.
                                xVLevelVouchers = xVLevelVouchers.Replace("?", "Â")
                            Catch ex As Exception
                            End Try
                            Try
                                xVLevelVouchers = xVLevelVouchers.Replace("�", "Â")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#264;") Then
                            Try
                                xVLevelVouchers = xVLevelVouchers.Replace("?", "Ĉ")
                            Catch ex As Exception
                            End Try
                            Try
                                xVLevelVouchers = xVLevelVouchers.Replace("�", "Ĉ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#202;") Then
                            Try
                                xVLevelVouchers = xVLevelVouchers.Replace("?", "Ê")
                            Catch ex As Exception
                            End Try
                            Try
                                xVLevelVouchers = xVLevelVouchers.Replace("�", "Ê")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#284;") Then
                            Try
                                xVLevelVouchers = xVLevelVouchers.Replace("?", "Ĝ")
                            Catch ex As Exception
                            End Try
                            Try
                                xVLevelVouchers = xVLevelVouchers.Replace("�", "Ĝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#292;") Then
                            Try
                                xVLevelVouchers = xVLevelVouchers.Replace("?", "Ĥ")
                            Catch ex As Exception
                            End Try
                            Try
                                xVLevelVouchers = xVLevelVouchers.Replace("�", "Ĥ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#206;") Then
                            Try
                                xVLevelVouchers = xVLevelVouchers.Replace("?", "Î")
                            Catch ex As Exception
                            End Try
                            Try
                                xVLevelVouchers = xVLevelVouchers.Replace("�", "Î")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#308;") Then
                            Try
                                xVLevelVouchers = xVLevelVouchers.Replace("?", "Ĵ")
                            Catch ex As Exception
                            End Try
                            Try
                                xVLevelVouchers = xVLevelVouchers.Replace("�", "Ĵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#212;") Then
                            Try
                                xVLevelVouchers = xVLevelVouchers.Replace("?", "Ô")
                            Catch ex As Exception
                            End Try
                            Try
                                xVLevelVouchers = xVLevelVouchers.Replace("�", "Ô")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#348;") Then
                            Try
                                xVLevelVouchers = xVLevelVouchers.Replace("?", "Ŝ")
                            Catch ex As Exception
                            End Try
                            Try
                                xVLevelVouchers = xVLevelVouchers.Replace("�", "Ŝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#219;") Then
                            Try
                                xVLevelVouchers = xVLevelVouchers.Replace("?", "Û")
                            Catch ex As Exception
                            End Try
                            Try
                                xVLevelVouchers = xVLevelVouchers.Replace("�", "Û")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#372;") Then
                            Try
                                xVLevelVouchers = xVLevelVouchers.Replace("?", "Ŵ")
                            Catch ex As Exception
                            End Try
                            Try
                                xVLevelVouchers = xVLevelVouchers.Replace("�", "Ŵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#374;") Then
                            Try
                                xVLevelVouchers = xVLevelVouchers.Replace("?", "Ŷ")
                            Catch ex As Exception
                            End Try
                            Try
                                xVLevelVouchers = xVLevelVouchers.Replace("�", "Ŷ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#7824;") Then
                            Try
                                xVLevelVouchers = xVLevelVouchers.Replace("?", "Ẑ")
                            Catch ex As Exception
                            End Try
                            Try
                                xVLevelVouchers = xVLevelVouchers.Replace("�", "Ẑ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#226;") Then
                            Try
                                xVLevelVouchers = xVLevelVouchers.Replace("?", "â")
                            Catch ex As Exception
                            End Try
                            Try
                                xVLevelVouchers = xVLevelVouchers.Replace("�", "â")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#265;") Then
                            Try
                                xVLevelVouchers = xVLevelVouchers.Replace("?", "ĉ")
                            Catch ex As Exception
                            End Try
                            Try
                                xVLevelVouchers = xVLevelVouchers.Replace("�", "ĉ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#234;") Then
                            Try
                                xVLevelVouchers = xVLevelVouchers.Replace("?", "ê")
                            Catch ex As Exception
                            End Try
                            Try
                                xVLevelVouchers = xVLevelVouchers.Replace("�", "ê")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#285;") Then
                            Try
                                xVLevelVouchers = xVLevelVouchers.Replace("?", "ĝ")
                            Catch ex As Exception
                            End Try
                            Try
                                xVLevelVouchers = xVLevelVouchers.Replace("�", "ĝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#293;") Then
                            Try
                                xVLevelVouchers = xVLevelVouchers.Replace("?", "ĥ")
                            Catch ex As Exception
                            End Try
                            Try
                                xVLevelVouchers = xVLevelVouchers.Replace("�", "ĥ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#238;") Then
                            Try
                                xVLevelVouchers = xVLevelVouchers.Replace("?", "î")
                            Catch ex As Exception
                            End Try
                            Try
                                xVLevelVouchers = xVLevelVouchers.Replace("�", "î")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#309;") Then
                            Try
                                xVLevelVouchers = xVLevelVouchers.Replace("?", "ĵ")
                            Catch ex As Exception
                            End Try
                            Try
                                xVLevelVouchers = xVLevelVouchers.Replace("�", "ĵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#244;") Then
                            Try
                                xVLevelVouchers = xVLevelVouchers.Replace("?", "ô")
                            Catch ex As Exception
                            End Try
                            Try
                                xVLevelVouchers = xVLevelVouchers.Replace("�", "ô")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#349;") Then
                            Try
                                xVLevelVouchers = xVLevelVouchers.Replace("?", "ŝ")
                            Catch ex As Exception
                            End Try
                            Try
                                xVLevelVouchers = xVLevelVouchers.Replace("�", "ŝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#251;") Then
                            Try
                                xVLevelVouchers = xVLevelVouchers.Replace("?", "û")
                            Catch ex As Exception
                            End Try
                            Try
                                xVLevelVouchers = xVLevelVouchers.Replace("�", "û")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#373;") Then
                            Try
                                xVLevelVouchers = xVLevelVouchers.Replace("?", "ŵ")
                            Catch ex As Exception
                            End Try
                            Try
                                xVLevelVouchers = xVLevelVouchers.Replace("�", "ŵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#375;") Then
                            Try
                                xVLevelVouchers = xVLevelVouchers.Replace("?", "ŷ")
                            Catch ex As Exception
                            End Try
                            Try
                                xVLevelVouchers = xVLevelVouchers.Replace("�", "ŷ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#7825;") Then
                            Try
                                xVLevelVouchers = xVLevelVouchers.Replace("?", "ẑ")
                            Catch ex As Exception
                            End Try
                            Try
                                xVLevelVouchers = xVLevelVouchers.Replace("�", "ẑ")
                            Catch ex As Exception
                            End Try
                        Else
                            ' In this branch a "?" is removed, not replaced.
                            xVLevelVouchers = xVLevelVouchers.Replace("?", "")
                        End If
                    Catch ex As Exception
                    End Try

                    ' HttpReplace takes no arguments. It is called here and again just after this
                    ' block, so it runs twice per ledger, and a failure of either call is ignored.
                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try
                Catch ex As Exception
                    ' A failure while building or reading the request ends the whole run, not just
                    ' this ledger. Vouchers already gathered from earlier ledgers are never
                    ' written to a sheet.
                    EndProgressBar()
                    ' The message shows only the exception text, not which ledger was being read.
                    MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ' Only ScreenUpdating is restored on this exit; DisplayAlerts stays as it was
                    ' set at the top.
                    Globals.ThisAddIn.Application.ScreenUpdating = True

                    ' Leaving here skips writing any sheet and skips deleting the temporary XML
                    ' file, so vouchers from earlier ledgers stay only in the grid.
                    Exit Sub
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
                ' For each ledger, EndProgressBar and then processThread.Show run after the
                ' request has returned.
                EndProgressBar()
                ' The progress text shows the escaped name, so 'Plant & Machinery' appears as
                ' 'Plant &amp; Machinery'.
                processThread.Show("Extracting " & Ledger & " Transactions" & "..." & "Please wait...")
                ' For a String, "= Nothing" is also true for an empty response. Either case skips
                ' this ledger, and rows of earlier ledgers are kept.
                If xVLevelVouchers = Nothing Then
                    EndProgressBar()
                    ' Continue For skips the parse for this ledger. EndProgressBar has then been
                    ' called twice for it: once before the progress message and once here.
                    Continue For
                End If
                Try
                    ' In the pattern, the pair '&#13;&#10;' is listed before the single codes, so
                    ' a carriage return and line feed are removed as one match. A lone '&#10;' or
                    ' '&#13;' is removed as well. A new Regex is built for each ledger.
                    xVLevelVouchers = xVLevelVouchers
                    ' The encoded line breaks and "&quot;" are removed before parsing, so quote
                    ' marks inside names and narrations disappear from the output.
                    Dim AfterReplacement As String = (New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)).Replace(xVLevelVouchers, "")
                    xVLevelVouchers = AfterReplacement
                Catch ex As Exception

                End Try
                ' The empty-response check above means that this step and the parse below run only
                ' on non-empty text.
                Try
                    ' Chr(5) is a control character that XML 1.0 does not allow. XmlDocument.Load
                    ' would reject the text if it were left in.
                    xVLevelVouchers = xVLevelVouchers.Replace(Chr(5), " ")
                Catch ex As Exception
                End Try

                ' This Try covers one ledger's parse and rows. Its Catch shows a message and moves
                ' on to the next ledger. Rows already added for this ledger stay in the grid.
                Try
                    ' A new document is created for each ledger, so nothing from the previous
                    ' response can be read again.
                    Dim xmlDoc As New XmlDocument()
                    Try
                        ' If parsing the text fails, GetNewXMLFile is given the same text and
                        ' test_Db.XML is loaded instead. If that load also throws, the Catch at
                        ' the end of this ledger's block names the ledger in a message and skips
                        ' all of its vouchers.
                        xmlDoc.Load(New StringReader(xVLevelVouchers))
                    Catch ex As Exception
                        GetNewXMLFile(xVLevelVouchers)
                        ' This is the same path that is deleted after a sheet with records has
                        ' been written.
                        xmlDoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                    End Try
                    ' The path is absolute, so it is evaluated from the document root even though
                    ' it runs on DocumentElement. A response with no vouchers at that exact path
                    ' gives an empty list and adds no rows for this ledger.
                    Dim nodes As XmlNodeList = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")
                    For Each node As XmlNode In nodes
                        Dim xVoucherDate As String = ""
                        Dim xVoucherType As String = ""
                        Dim xVoucherNumber As String = ""
                        ' vchDate starts as Nothing, so a voucher with no DATE, or an empty one,
                        ' gets an empty date cell.
                        Dim vchDate As String = Nothing
                        ' All three reads share one Try. A missing DATE therefore leaves the type
                        ' and number empty too, and a missing VOUCHERTYPENAME leaves the number
                        ' empty.
                        Try
                            xVoucherDate = node.SelectSingleNode("DATE").InnerText
                            xVoucherType = node.SelectSingleNode("VOUCHERTYPENAME").InnerText
                            xVoucherNumber = node.SelectSingleNode("VOUCHERNUMBER").InnerText
                        Catch ex As Exception
                        End Try
                        Try
                            ' An empty DATE skips this and leaves the date empty. A short DATE makes
                            ' Substring throw here and again inside the Catch. That second throw
                            ' leaves the voucher loop and drops the rest of this ledger's vouchers.
                            If xVoucherDate IsNot Nothing AndAlso xVoucherDate <> "" Then
                                ' DATE is read as yyyymmdd. For "20230415", CDate("15/04/2023")
                                ' only checks the date, because its result is overwritten on the
                                ' next line. The stored text is "15", then getMonthName("04"),
                                ' then "2023".
                                vchDate = CDate(xVoucherDate.Substring(6, 2) & "/" & xVoucherDate.Substring(4, 2) & "/" & xVoucherDate.Substring(0, 4))
                                ' This line overwrites the CDate result with the day, month name
                                ' and year text. Since vchDate is a String, the CDate result was
                                ' also stored only as text.
                                vchDate = xVoucherDate.Substring(6, 2) & " " & getMonthName(xVoucherDate.Substring(4, 2)) & " " & xVoucherDate.Substring(0, 4)
                            End If
                        Catch ex As Exception
                            ' Both branches build the same text, so the result does not depend on
                            ' whether CDate accepted the day/month/year string under the current
                            ' culture. For '20230231', CDate rejects 31 February, and the Catch
                            ' still stores '31', then getMonthName('02'), then '2023'.
                            vchDate = xVoucherDate.Substring(6, 2) & " " & getMonthName(xVoucherDate.Substring(4, 2)) & " " & xVoucherDate.Substring(0, 4)
                        End Try
                        Try
                            ' Rows.Add throws on a grid with no columns, so ColumnCount is set
                            ' before every Rows.Add in this method. Setting it to 6 when it is
                            ' already 6 leaves the columns and their cells as they are.
                            DGV_CashDetails.Refresh()
                            ' The grid always has 6 columns: 0 date, 1 ledger, 2 voucher type, 3
                            ' voucher number, 4 amounts whose text had a minus, 5 all other
                            ' amounts.
                            DGV_CashDetails.ColumnCount = 6
                        Catch ex As Exception
                        End Try
                        ' This row is only filled by whichever entry comes first. nodeIndex is
                        ' shared by the three lists below: LEDGERENTRIES.LIST,
                        ' ALLLEDGERENTRIES.LIST and the inventory ACCOUNTINGALLOCATIONS.LIST. The
                        ' first entry found in any of them writes into this row, and every later
                        ' entry adds its own row that repeats the date, type and number. A voucher
                        ' with no entries in any list leaves this row with no ledger or amount, so
                        ' it is removed by the filter at 978.
                        DGV_CashDetails.Rows.Add()
                        ' Each write addresses the last row through RowCount - 1, not through the
                        ' index that Rows.Add returns.
                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(0).Value = vchDate
                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(2).Value = xVoucherType
                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(3).Value = xVoucherNumber
                        ' Only direct children named LEDGERENTRIES.LIST are read here. The other
                        ' two entry lists are read after this loop, in a fixed order.
                        Dim ledgernodes As XmlNodeList = node.SelectNodes("LEDGERENTRIES.LIST")
                        ' Declared per voucher, so the count restarts at 0 for each VOUCHER node.
                        ' It is not reset between the three entry lists.
                        Dim nodeIndex As Integer = 0
                        For Each ledgernode As XmlNode In ledgernodes
                            ' The voucher's first entry, from whichever list, fills the row added
                            ' above. Every later entry gets a new row.
                            If nodeIndex = 0 Then
                                Dim xLedgerName As String = ""
                                Dim xLedgerAmount As String = ""
                                Try
                                    ' A missing LEDGERNAME leaves both values empty. A missing
                                    ' AMOUNT leaves only the amount empty. An empty amount goes to
                                    ' column 5 as '' and stays blank through the clean-up pass.
                                    xLedgerName = ledgernode.SelectSingleNode("LEDGERNAME").InnerText
                                    xLedgerAmount = ledgernode.SelectSingleNode("AMOUNT").InnerText

                                Catch ex As Exception
                                End Try

                                ' The ledger name goes into column 1 even when it is empty.
                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(1).Value = xLedgerName
                                ' Any "-" in the AMOUNT text sends the value to column 4, not only
                                ' a leading sign.
                                If xLedgerAmount.Contains("-") Then
                                    ' A minus anywhere in the text picks column 4. An '=' in the
                                    ' text means only the part after the first '=' is used;
                                    ' without one, the whole text is used.
                                    If xLedgerAmount.Contains("=") Then
                                        ' Only the text between the first and second "=" is kept.
                                        ' The currency prefix is removed here, and any other
                                        ' characters are removed by the clean-up at 779.
                                        Dim arry() As String = xLedgerAmount.Split("=")
                                        ' Contains('=') guarantees at least two parts, so arry(1)
                                        ' exists. For a text such as 'x=-₹ 1,250.00=y', arry(1) is
                                        ' '-₹ 1,250.00' and the replace leaves '1,250.00'. The
                                        ' comma is removed later by the digit filter.
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = arry(1).Replace("-₹ ", "")
                                    Else
                                        ' Every minus sign is removed, not only a leading one, and
                                        ' the value still goes to column 4. For '-50000.00', the
                                        ' cell gets '50000.00'.
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = xLedgerAmount.Replace("-", "")
                                    End If
                                Else
                                    If xLedgerAmount.Contains("=") Then
                                        Dim arry() As String = xLedgerAmount.Split("=")
                                        ' This replace matches only '₹' with a space on both
                                        ' sides. If '₹' starts arry(1) with no space before it,
                                        ' the sign stays here and is removed later by the digit
                                        ' filter.
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = arry(1).Replace(" ₹ ", "")
                                    Else
                                        ' The AMOUNT text is stored unchanged here; any characters
                                        ' other than digits and dots are removed in the clean-up
                                        ' pass.
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = xLedgerAmount
                                    End If
                                End If
                            Else
                                ' Each later entry repeats the date, type and number on its own
                                ' row. Every row can then be read on its own once the grid is
                                ' pasted into the sheet.
                                Try
                                    DGV_CashDetails.Refresh()
                                    DGV_CashDetails.ColumnCount = 6
                                Catch ex As Exception
                                End Try
                                DGV_CashDetails.Rows.Add()
                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(0).Value = vchDate
                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(2).Value = xVoucherType
                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(3).Value = xVoucherNumber

                                Dim xLedgerName As String = ""
                                Dim xLedgerAmount As String = ""
                                Try
                                    xLedgerName = ledgernode.SelectSingleNode("LEDGERNAME").InnerText
                                    xLedgerAmount = ledgernode.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try

                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(1).Value = xLedgerName


                                If xLedgerAmount.Contains("-") Then
                                    If xLedgerAmount.Contains("=") Then
                                        Dim arry() As String = xLedgerAmount.Split("=")

                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = arry(1).Replace("-₹ ", "")
                                    Else
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = xLedgerAmount.Replace("-", "")
                                    End If
                                Else
                                    If xLedgerAmount.Contains("=") Then
                                        Dim arry() As String = xLedgerAmount.Split("=")
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = arry(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = xLedgerAmount
                                    End If
                                End If
                            End If
                            ' nodeIndex is not reset before the next list. The next list can
                            ' therefore fill the first row only when this voucher had no
                            ' LEDGERENTRIES.LIST entries.
                            nodeIndex = nodeIndex + 1
                        Next
                        Try
                            ' A failure on one entry stops this list for the current voucher only.
                            ' The inventory allocations below are still read.
                            Dim ledgernodes1 As XmlNodeList = node.SelectNodes("ALLLEDGERENTRIES.LIST")
                            For Each ledgernode As XmlNode In ledgernodes1
                                ' For example, a voucher with two LEDGERENTRIES.LIST entries and
                                ' three ALLLEDGERENTRIES.LIST entries gives five rows, with the
                                ' first row filled from LEDGERENTRIES.LIST.
                                If nodeIndex = 0 Then
                                    Dim xLedgerName As String = ""
                                    Dim xLedgerAmount As String = ""
                                    Try
                                        xLedgerName = ledgernode.SelectSingleNode("LEDGERNAME").InnerText
                                        xLedgerAmount = ledgernode.SelectSingleNode("AMOUNT").InnerText

                                    Catch ex As Exception
                                    End Try

                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(1).Value = xLedgerName
                                    If xLedgerAmount.Contains("-") Then
                                        If xLedgerAmount.Contains("=") Then
                                            Dim arry() As String = xLedgerAmount.Split("=")
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = arry(1).Replace("-₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = xLedgerAmount.Replace("-", "")
                                        End If
                                    Else
                                        If xLedgerAmount.Contains("=") Then
                                            Dim arry() As String = xLedgerAmount.Split("=")
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = arry(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = xLedgerAmount
                                        End If

                                    End If
                                Else
                                    Try
                                        DGV_CashDetails.Refresh()
                                        DGV_CashDetails.ColumnCount = 6
                                    Catch ex As Exception

                                    End Try
                                    DGV_CashDetails.Rows.Add()
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(0).Value = vchDate
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(2).Value = xVoucherType
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(3).Value = xVoucherNumber

                                    Dim xLedgerName As String = ""
                                    Dim xLedgerAmount As String = ""
                                    Try
                                        xLedgerName = ledgernode.SelectSingleNode("LEDGERNAME").InnerText
                                        xLedgerAmount = ledgernode.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try

                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(1).Value = xLedgerName


                                    If xLedgerAmount.Contains("-") Then
                                        If xLedgerAmount.Contains("=") Then
                                            Dim arry() As String = xLedgerAmount.Split("=")

                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = arry(1).Replace("-₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = xLedgerAmount.Replace("-", "")
                                        End If
                                    Else
                                        If xLedgerAmount.Contains("=") Then
                                            Dim arry() As String = xLedgerAmount.Split("=")
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = arry(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = xLedgerAmount
                                        End If
                                    End If
                                End If
                                nodeIndex = nodeIndex + 1
                            Next
                        Catch ex As Exception

                        End Try
                        Try
                            ' The path collects the ACCOUNTINGALLOCATIONS.LIST entries under every
                            ' ALLINVENTORYENTRIES.LIST child, in document order. They are added
                            ' after the ledger entries of the same voucher.
                            Dim ledgernodes1 As XmlNodeList = node.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                            For Each ledgernode As XmlNode In ledgernodes1
                                ' As with the list above, any failure inside this loop stops only
                                ' this list for the current voucher.
                                If nodeIndex = 0 Then
                                    Dim xLedgerName As String = ""
                                    Dim xLedgerAmount As String = ""
                                    Try
                                        xLedgerName = ledgernode.SelectSingleNode("LEDGERNAME").InnerText
                                        xLedgerAmount = ledgernode.SelectSingleNode("AMOUNT").InnerText

                                    Catch ex As Exception
                                    End Try

                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(1).Value = xLedgerName
                                    If xLedgerAmount.Contains("-") Then
                                        If xLedgerAmount.Contains("=") Then
                                            Dim arry() As String = xLedgerAmount.Split("=")
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = arry(1).Replace("-₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = xLedgerAmount.Replace("-", "")
                                        End If
                                    Else
                                        If xLedgerAmount.Contains("=") Then
                                            Dim arry() As String = xLedgerAmount.Split("=")
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = arry(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = xLedgerAmount
                                        End If
                                    End If
                                Else
                                    Try
                                        DGV_CashDetails.Refresh()
                                        DGV_CashDetails.ColumnCount = 6
                                    Catch ex As Exception
                                    End Try
                                    DGV_CashDetails.Rows.Add()
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(0).Value = vchDate
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(2).Value = xVoucherType
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(3).Value = xVoucherNumber

                                    Dim xLedgerName As String = ""
                                    Dim xLedgerAmount As String = ""
                                    Try
                                        xLedgerName = ledgernode.SelectSingleNode("LEDGERNAME").InnerText
                                        xLedgerAmount = ledgernode.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try

                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(1).Value = xLedgerName
                                    If xLedgerAmount.Contains("-") Then
                                        If xLedgerAmount.Contains("=") Then
                                            Dim arry() As String = xLedgerAmount.Split("=")
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = arry(1).Replace("-₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = xLedgerAmount.Replace("-", "")
                                        End If
                                    Else
                                        If xLedgerAmount.Contains("=") Then
                                            Dim arry() As String = xLedgerAmount.Split("=")
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = arry(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = xLedgerAmount
                                        End If
                                    End If
                                End If
                                nodeIndex = nodeIndex + 1
                            Next
                        Catch ex As Exception
                        End Try
                    Next
                Catch ex As Exception
                    ' pLedger holds the name before escaping, so the message shows 'Plant &
                    ' Machinery' rather than the '&amp;' form. After the message, the loop goes on
                    ' with the next ledger.
                    MessageBox.Show("Error in reading " & pLedger.ToString & " transactions: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Try

            Next
            ' This pass runs once over all rows after every ledger has been read. A single Try
            ' covers the whole pass, so one failure stops the clean-up for all rows after it.
            Try
                For rw = 0 To DGV_CashDetails.Rows.Count - 1
                    ' Cells that were never written are Nothing and are skipped. The row's other
                    ' amount column is checked separately.
                    If Not DGV_CashDetails.Rows(rw).Cells(4).Value Is Nothing Then
                        ' Minus signs are removed here as a separate step, before the digit filter
                        ' below runs.
                        DGV_CashDetails.Rows(rw).Cells(4).Value = DGV_CashDetails.Rows(rw).Cells(4).Value.ToString.Replace("-", "")
                        Dim MatchNumAmount2 As String = DGV_CashDetails.Rows(rw).Cells(4).Value
                        ' A String compared with "<> Nothing" is False for "", so empty cells skip
                        ' the scan.
                        If MatchNumAmount2 <> Nothing Then
                            Dim str As String = MatchNumAmount2

                            ' Only digits and "." survive, so minus signs, commas, spaces and
                            ' currency signs all go. For example, "1,25,000.00" becomes
                            ' "125000.00". A text with two dots keeps both.
                            For Each c As Char In str
                                Select Case c
                                    Case "0"c To "9"c, "."c
                                    Case Else
                                        ' Replace removes every copy of c at once, so a repeated
                                        ' character is already gone when the loop reaches it
                                        ' again. The loop walks str, which holds the original
                                        ' text, so the characters visited do not change as
                                        ' MatchNumAmount2 shrinks.
                                        MatchNumAmount2 = MatchNumAmount2.Replace(c, [String].Empty)
                                End Select
                            Next
                        End If
                        ' The cleaned value is still text. Excel decides its type when the grid
                        ' text is pasted.
                        DGV_CashDetails.Rows(rw).Cells(4).Value = MatchNumAmount2
                    End If
                    ' Column 5 gets the same digit-and-dot filter without the separate minus step.
                    ' Values reach column 5 only when their AMOUNT text had no '-'.
                    If Not DGV_CashDetails.Rows(rw).Cells(5).Value Is Nothing Then
                        Dim MatchNumAmount2 As String = DGV_CashDetails.Rows(rw).Cells(5).Value
                        If MatchNumAmount2 <> Nothing Then
                            Dim str As String = MatchNumAmount2
                            For Each c As Char In str
                                Select Case c
                                    Case "0"c To "9"c, "."c
                                    Case Else
                                        MatchNumAmount2 = MatchNumAmount2.Replace(c, [String].Empty)
                                End Select
                            Next
                        End If
                        DGV_CashDetails.Rows(rw).Cells(5).Value = MatchNumAmount2
                    End If
                Next
            Catch ex As Exception
            End Try

            ' These alignments change only how the grid shows its cells. The clipboard copy below
            ' takes plain Unicode text, so the sheet gets its alignment from the later Excel
            ' calls.
            DGV_CashDetails.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_CashDetails.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            ' GFName is set before either output branch and is not read again in this method.
            GFName = "FixedAssetsPurcDuringYear"
            ' The grid gains a row for every voucher node, even one with no entries. Zero rows
            ' therefore means no ledger returned a voucher that could be read.
            If DGV_CashDetails.RowCount = 0 Then
                EndProgressBar()
                Try
                    ' newSheet is not used again; every later call works through ActiveSheet
                    ' instead.
                    Dim newSheet As Object
                    ' No Before argument is given, so the sheet is added after the active sheet
                    ' and becomes active. Every later ActiveSheet call depends on that.
                    newSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                    Dim sheetName As String = "FixedAssetsPurcDuringYear"
                    Try
                        ' If Excel rejects the name, for example because it is longer than 31
                        ' characters or already used, the Catch keeps the default sheet name.
                        SheetFileName = ListOfSheetNames(sheetName)
                        ' The sheet name is 'Vch_' followed by whatever ListOfSheetNames returns
                        ' for the base name.
                        Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
                    Catch ex As Exception

                    End Try
                    ' The range is the full grid of a 16,384-column, 1,048,576-row sheet.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()

                    ' The new sheet then holds only this text, in A1.
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    ' The Selection is still the whole sheet from 830, so bold applies to every
                    ' cell, not only A1.
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    ' This exit skips the shared steps after the outer Try, so no EmpRow, filter
                    ' or column change is applied to the no-records sheet.
                    Exit Sub
                Catch ex As Exception

                End Try
                ' This line is reached only when a step inside the no-records Try threw. Any sheet
                ' already added is left as it is.
                Exit Sub
            Else
                Dim newSheet As Object
                ' The sheet is created as in the no-records branch: it is added after the current
                ' active sheet and becomes the active sheet.
                newSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim sheetName As String = "FixedAssetsPurcDuringYear"
                Try
                    SheetFileName = ListOfSheetNames(sheetName)
                    Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
                Catch ex As Exception
                End Try
                Try
                    ' Delimiters takes no arguments, and any failure it raises is ignored.
                    Delimiters()
                Catch ex As Exception
                End Try

                ' The header text comes from VoucherlistingDatagrid, not from DGV_CashDetails.
                ' Later steps assume the data fills A to F, so the two grids must stay in the same
                ' column order.
                For i As Integer = 0 To VoucherlistingDatagrid.Columns.Count - 1

                    ' Header cells are written one by one into row 1, in column i + 1, for as many
                    ' columns as VoucherlistingDatagrid has.
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).Value = (VoucherlistingDatagrid.Columns(i).HeaderText.ToString)
                Next
                Dim Used As Object
                Used = Globals.ThisAddIn.Application.ActiveSheet
                Dim myMissing As Object = System.Reflection.Missing.Value
                Dim rng As Object
                With Used
                    ' rng points at A1 only so that its entire row can be formatted.
                    rng = .Range("A1")
                    ' EntireRow makes every cell of row 1 bold, not only the header cells.
                    rng.EntireRow.Font.Bold = True
                End With
                ' The copy leaves out headers because row 1 already holds them. This replaces
                ' whatever the user had on the clipboard with the grid's tab-separated text.
                DGV_CashDetails.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                ' SelectAll selects every cell, so the copy covers the whole grid.
                DGV_CashDetails.SelectAll()
                Dim dataObj As DataObject = DGV_CashDetails.GetClipboardContent()
                ' In the Unicode text form, cells are separated by tabs and rows by line breaks.
                ' An empty cell still keeps its tab, so each row lands in columns A to F.
                Dim stringData As String = TryCast(dataObj.GetData(DataFormats.UnicodeText), String)
                ' If the text form is missing, stringData is Nothing and SetText throws. The outer
                ' Catch then reports the failure as 'Error:'.
                System.Windows.Forms.Clipboard.SetText(stringData, System.Windows.Forms.TextDataFormat.UnicodeText)
                ' Pasting at A3 leaves row 2 empty. That row is frozen under the header and later
                ' removed by the filter at 978.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A3").Select()
                ' Paste puts the text at the selected cell A3 and spreads it across the columns at
                ' each tab.
                Globals.ThisAddIn.Application.ActiveSheet.Paste()
                rng = Nothing
                ' releaseObject1 is given the sheet reference that was used for the header
                ' formatting.
                releaseObject1(Used)
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                ' Top and left alignment are set on the whole used range first. Later steps
                ' override them for row 1 and for columns A, D, E and F.
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                ' With row 2 selected, FreezePanes fixes row 1 in place.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                Dim Used1 As Object
                Used1 = Globals.ThisAddIn.Application.ActiveSheet
                With Used1

                    With .Cells(1, 1)
                        ' Row 1 is centred vertically here and horizontally in the next block.
                        ' This overrides the top and left alignment set on the used range.
                        .Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                    End With
                End With


                Dim Used2 As Object
                Used2 = Globals.ThisAddIn.Application.ActiveSheet
                With Used2

                    With .Cells(1, 1)
                        .Entirerow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                    End With
                End With

                Dim Used3 As Object
                Used3 = Globals.ThisAddIn.Application.ActiveSheet
                With Used3
                    With .cells(1, 1)
                        .EntireRow.font.bold = True

                    End With
                End With

                ' Columns are fitted again after the header alignment changes, before the width
                ' cap below is applied.
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                ' Any column wider than 80 is capped at 80 and wraps its text. The index matches
                ' sheet columns only because the used range starts in column A.
                For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    ' Each column is selected so that its width can be read from Selection. The
                    ' selection is then moved back to row 1 of that column.
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select
                    ' ColumnWidth is measured in Excel's character-width units. Any column wider
                    ' than 80 is set to exactly 80.
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select
                Next
                Try
                    ' Columns A, D, E and F are right-aligned here. This overrides the left
                    ' alignment set on column A at 881.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()


                    ' After A2 is selected, EntireColumn widens the selection to all of column A,
                    ' header included.
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    ' Cells called on the Application refers to the active sheet, so these calls
                    ' right-align columns D, E and F of the new sheet.
                    Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 1).select
                Catch ex As Exception
                End Try

                Try
                    ' The Comma style covers both amount columns before F is dropped at 983.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select
                    ' The Comma style sets a number format. Cells that Excel kept as text show
                    ' their text unchanged.
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                GlobalVariable1.EndProgressBar()

                Try
                    ' The temporary file is deleted only on this path. The no-records and error
                    ' exits leave it on disk.
                    If File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                        ' Delete failures are ignored, so a file that cannot be deleted is left in
                        ' place.
                        File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                    End If
                Catch ex As Exception

                End Try
                ' FreezeHeaderRow has no Try of its own. A failure there goes to the outer Catch
                ' and skips the EmpRow and filter steps below.
                FreezeHeaderRow()
                Try
                    ' Any failure in HormoniseColName is ignored.
                    HormoniseColName()
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            End If
        Catch ex As Exception
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            EndProgressBar()
            MessageBox.Show("Error: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ' Exiting here skips the EmpRow, filter and column steps below.
            Exit Sub
        End Try
        ' Only the non-empty path reaches this clean-up. The no-records path exits at 837 or 841,
        ' and any error exits at 964.
        Try
            ' EmpRow takes no arguments, and any failure it raises is ignored. It runs before
            ' UsedRange is read for the row count.
            EmpRow()
        Catch ex As Exception
        End Try
        ' count holds the number of rows in the active sheet's used range.
        Dim count As Integer

        ' Rows 2 to count are selected and filtered. This needs UsedRange to start at row 1, which
        ' the header in A1 provides.
        count = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        Try
            ' This stays off so that Excel does not prompt before deleting whole rows of a
            ' filtered range.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            ' Called without arguments, AutoFilter turns the filter on for the new sheet. The next
            ' call then sets the criterion on field 5, which is column E.
            Globals.ThisAddIn.Application.Selection.AutoFilter
            ' On this path at least one grid row was pasted starting at A3, so count is at least
            ' 3. The range '2:count' therefore always starts above its end.
            Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & count & "").Select
            ' The filter keeps only rows with an amount in column E, which holds grid column 4,
            ' the amounts whose AMOUNT text had a minus sign. Rows with an amount only in column F
            ' are deleted, and column F is then dropped at 983. For example, a voucher with an
            ' asset entry of "-50000.00" and a bank entry of "50000.00" keeps the asset row
            ' showing 50000.00 and loses the bank row. Criteria "=" matches blank cells, so the
            ' blank row 2 left by the paste at A3 is deleted too.
            Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$F$" & count & "").AutoFilter(Field:=5, Criteria1:="=")
            ' With a filter active, deleting the selected rows 2:count removes only the visible
            ' rows, which are the blank-E rows. The hidden rows with amounts stay.
            Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlUp)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            ' ShowAllData clears the criterion so the kept rows show again. The filter arrows stay
            ' on row 1.
            Globals.ThisAddIn.Application.ActiveSheet.ShowAllData
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            ' Column F held the amounts without a minus sign. Once it is gone, column E alone is
            ' relabelled "Amount".
            Globals.ThisAddIn.Application.ActiveSheet.Columns("F:F").Delete
            Globals.ThisAddIn.Application.ActiveSheet.Range("E1").Select
            ' Writing plain text through FormulaR1C1 stores it as the cell value. This replaces
            ' the header that came from VoucherlistingDatagrid.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Amount"
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
        Catch ex As Exception
        End Try
    End Sub
End Class
