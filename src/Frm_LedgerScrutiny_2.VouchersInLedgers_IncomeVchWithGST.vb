' Fetches the vouchers of every ledger ticked in Chk_SelectLedger from Tally as XML, lists each
' ledger line of each voucher as a row of DGV_DisplayExt, and then copies the grid onto a new
' Excel worksheet. Each ledger name is escaped before it goes into the request, and accented
' characters lost in the reply are patched back before parsing. A voucher whose ledger lines name
' no IGST, CGST or SGST ledger has its voucher numbers blanked, and after the paste an AutoFilter
' on that column deletes those rows. State is shared through form fields such as Ledger,
' RequestXML and LedgerNameContainsGST, and through Excel's active sheet and current selection, so
' the steps must run in the order written.
Imports Tally
Imports Tally.Request
Imports System.io
Imports System.IO.File
Imports System.Text.RegularExpressions
Imports System.Xml
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports Winner
Imports Microsoft.SqlServer
Imports PRISAREX_PF

Partial Public Class Frm_LedgerScrutiny_2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs in three phases: a loop over the checked ledgers that requests, cleans, parses and
    ''' loads vouchers into the grid; a pass that strips the amount cells down to digits and dots;
    ''' and the Excel export, which pastes the grid, formats it and deletes the non-GST rows. An
    ''' error in the first two phases is reported by the outer catch, which ends the method. Errors
    ''' in the later Excel steps are caught and ignored one step at a time.
    ''' </summary>
    Private Sub VouchersInLedgers_IncomeVchWithGST()
        ' The same processThread gets a new message later for each ledger, so this text shows only
        ' until the first ledger's reply has come back.
        Call processThread.Show("Extracting the Results...Please wait...")

        ' Both settings stay off for the whole run. The outer catch turns both back on, and the
        ' connection-error path turns ScreenUpdating back on before it leaves.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            ' The bar is started once here, but EndProgressBar is called for every ledger and
            ' again at several points of the export.
            Call StartProgressBar1()
            Dim Response_ As String = Nothing

            ' Cleared once before the loop. After that, each ledger overwrites RequestXML only
            ' when one of the two radio buttons is checked.
            RequestXML = Nothing

            ' Each checked item's ToString is taken as the ledger name. Ledger is a form field,
            ' not a local, so the escaped name is what later messages display.
            For Each itemChecked As Object In (Chk_SelectLedger.CheckedItems)
                Ledger = itemChecked.ToString

                ' The name is placed as text inside the CHILDOF element of the request, so '&',
                ' '<' and '>' must become "&amp;", "&lt;" and "&gt;" or the request is malformed.
                ' For example, "A&B" becomes "A&amp;B". Each check below runs in turn, so every
                ' listed character found is rewritten.
                If (Ledger.Contains("&")) Then
                    ' '&' has to be handled before any numeric reference is added, because those
                    ' references begin with '&' and would otherwise be turned into "&amp;#194;"
                    ' and the like.
                    Try
                        Ledger = Ledger.Replace("&", "&amp;")
                    Catch ex As Exception
                    End Try
                End If
                ' Applied without a Contains test. Replace leaves the string unchanged when
                ' neither character is present.
                Ledger = Ledger.Replace("<", "&lt;").Replace(">", "&gt;")
                ' The name is sent wrapped in literal double quotes inside CHILDOF, so any quote
                ' inside it is dropped rather than escaped. For example, A"B is requested as AB.
                If (Ledger.Contains("""")) Then
                    Try
                        Ledger = Ledger.Replace("""", "")
                    Catch ex As Exception
                    End Try
                End If
                ' Each accented letter below becomes a decimal numeric character reference of its
                ' own code point; for example, "Â" (U+00C2) becomes "&#194;". An XML reader treats
                ' the reference as the same character, and the same reference strings are tested
                ' again after the reply arrives.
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
                If (Ledger.Contains("Ẑ")) Then
                    Try
                        Ledger = Ledger.Replace("Ẑ", "&#7824;")
                    Catch ex As Exception
                    End Try
                End If
                ' The lowercase forms follow the same pattern as the uppercase ones above, each
                ' mapped to the reference of its own code point.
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
                ' This is the last of the character checks. All earlier ones have already been
                ' applied by the time it runs, whatever their outcome.
                If (Ledger.Contains("ẑ")) Then
                    Try
                        Ledger = Ledger.Replace("ẑ", "&#7825;")
                    Catch ex As Exception
                    End Try
                Else
                    ' Assigns Ledger to itself, so a name without "ẑ" keeps every replacement made
                    ' above.
                    Ledger = Ledger
                End If

                ' Any exception from building the request or from the call that fetches it ends
                ' the whole method through the catch below, so ledgers later in the list are not
                ' fetched.
                Try
                    ' The gateway form sends no SVFROMDATE or SVTODATE, so no period is given in
                    ' this request.
                    If (Rb_TallyGateway.Checked = True) Then
                        RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION>" & _
                                 "<TALLYREQUEST>Export</TALLYREQUEST>" & _
                                 "<TYPE>Collection</TYPE>" & _
                                 "<ID>Vouchers of Party</ID></HEADER>" & _
                                 "<BODY><DESC><STATICVARIABLES>" & _
                                 "<EXPLODEFLAG>Yes</EXPLODEFLAG>" & _
                                 "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES>" & _
                                 "<TDL><TDLMESSAGE><COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No"">" & _
                                 "<TYPE>VOUCHERS:LEDGER</TYPE><CHILDOF>" & """" & Ledger & """" & "</CHILDOF>" & _
                                 "<FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH>" & _
                                 "</COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                    ElseIf (Rb_Custom.Checked = True) Then
                        ' Adds the range from the two date pickers. Day, month and year are
                        ' written unpadded as day/month/year inside literal quotes, so day 5 of
                        ' month 3 starts the value as "5/3/".
                        RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION>" & _
                                 "<TALLYREQUEST>Export</TALLYREQUEST>" & _
                                 "<TYPE>Collection</TYPE>" & _
                                 "<ID>Vouchers of Party</ID></HEADER>" & _
                                 "<BODY><DESC><STATICVARIABLES>" & _
                                 "<EXPLODEFLAG>Yes</EXPLODEFLAG>" & _
                                 "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & _
                                 "<SVFROMDATE TYPE=""Date"">""" & Dtp_StartDate_Ext.Value.Day & "/" & Dtp_StartDate_Ext.Value.Month & "/" & Dtp_StartDate_Ext.Value.Year & """</SVFROMDATE>" & _
                                 "<SVTODATE TYPE=""Date"">""" & Dtp_EndDate_Ext.Value.Day & "/" & Dtp_EndDate_Ext.Value.Month & "/" & Dtp_EndDate_Ext.Value.Year & """</SVTODATE></STATICVARIABLES>" & _
                                 "<TDL><TDLMESSAGE><COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No"">" & _
                                 "<TYPE>VOUCHERS:LEDGER</TYPE><CHILDOF>" & """" & Ledger & """" & "</CHILDOF>" & _
                                 "<FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH>" & _
                                 "</COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                    End If

                    ' Cleared first, so a failed call cannot leave the previous ledger's reply in
                    ' place.
                    Response_ = Nothing
                    ' Response_TallyRequest takes no argument. The request just built is left in
                    ' RequestXML ahead of this call.
                    Response_ = Response_TallyRequest()

                    ' The ElseIf chain picks only the first escaped letter found, in the order
                    ' uppercase then lowercase. Every "?" and every U+FFFD replacement character
                    ' anywhere in the reply then becomes that letter. For example, with "&#194;"
                    ' in Ledger, a narration "Paid?" becomes "PaidÂ".
                    Try ' HTML Spl Char Replacement
                        If (Ledger.Contains("&#194;")) Then ' IF  Â Contains In Ledger Names
                            Try
                                ' Handles letters that came back as a plain question mark.
                                Response_ = Response_.Replace("?", "Â")
                            Catch ex As Exception
                            End Try
                            Try
                                ' Handles letters that came back as the U+FFFD replacement
                                ' character.
                                Response_ = Response_.Replace("�", "Â")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#264;")) Then ' IF  Ĉ Contains In Ledger Names
                            Try
                                Response_ = Response_.Replace("?", "Ĉ")
                            Catch ex As Exception
                            End Try
                            Try
                                Response_ = Response_.Replace("�", "Ĉ")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#202;")) Then ' IF  Ê Contains In Ledger Names
                            Try
                                Response_ = Response_.Replace("?", "Ê")
                            Catch ex As Exception
                            End Try
                            Try
                                Response_ = Response_.Replace("�", "Ê")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#284;")) Then ' IF  Ĝ Contains In Ledger Names
                            Try
                                Response_ = Response_.Replace("?", "Ĝ")
                            Catch ex As Exception
                            End Try
                            Try
                                Response_ = Response_.Replace("�", "Ĝ")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#292;")) Then ' IF  Ĥ Contains In Ledger Names
                            Try
                                Response_ = Response_.Replace("?", "Ĥ")
                            Catch ex As Exception
                            End Try
                            Try
                                Response_ = Response_.Replace("�", "Ĥ")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#206;")) Then ' IF  Î Contains In Ledger Names
                            Try
                                Response_ = Response_.Replace("?", "Î")
                            Catch ex As Exception
                            End Try
                            Try
                                Response_ = Response_.Replace("�", "Î")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#308;")) Then ' IF  Ĵ Contains In Ledger Names
                            Try
                                Response_ = Response_.Replace("?", "Ĵ")
                            Catch ex As Exception
                            End Try
                            Try
                                Response_ = Response_.Replace("�", "Ĵ")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#212;")) Then ' IF  Ô Contains In Ledger Names
                            Try
                                Response_ = Response_.Replace("?", "Ô")
                            Catch ex As Exception
                            End Try
                            Try
                                Response_ = Response_.Replace("�", "Ô")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#348;")) Then ' IF  Ŝ Contains In Ledger Names
                            Try
                                Response_ = Response_.Replace("?", "Ŝ")
                            Catch ex As Exception
                            End Try
                            Try
                                Response_ = Response_.Replace("�", "Ŝ")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#219;")) Then ' IF  Û Contains In Ledger Names
                            Try
                                Response_ = Response_.Replace("?", "Û")
                            Catch ex As Exception
                            End Try
                            Try
                                Response_ = Response_.Replace("�", "Û")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#372;")) Then ' IF  Ŵ Contains In Ledger Names
                            Try
                                Response_ = Response_.Replace("?", "Ŵ")
                            Catch ex As Exception
                            End Try
                            Try
                                Response_ = Response_.Replace("�", "Ŵ")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#374;")) Then ' IF  Ŷ Contains In Ledger Names
                            Try
                                Response_ = Response_.Replace("?", "Ŷ")
                            Catch ex As Exception
                            End Try
                            Try
                                Response_ = Response_.Replace("�", "Ŷ")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#7824;")) Then ' IF  Ẑ Contains In Ledger Names
                            Try
                                Response_ = Response_.Replace("?", "Ẑ")
                            Catch ex As Exception
                            End Try
                            Try
                                Response_ = Response_.Replace("�", "Ẑ")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#226;")) Then ' IF  â Contains In Ledger Names
                            ' Lowercase branches are reached only when the name contains none of
                            ' the uppercase references above.
                            Try
                                Response_ = Response_.Replace("?", "â")
                            Catch ex As Exception
                            End Try
                            Try
                                Response_ = Response_.Replace("�", "â")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#265;")) Then ' IF  ĉ Contains In Ledger Names
                            Try
                                Response_ = Response_.Replace("?", "ĉ")
                            Catch ex As Exception
                            End Try
                            Try
                                Response_ = Response_.Replace("�", "ĉ")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#234;")) Then ' IF  ê Contains In Ledger Names
                            Try
                                Response_ = Response_.Replace("?", "ê")
                            Catch ex As Exception
                            End Try
                            Try
                                Response_ = Response_.Replace("�", "ê")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#285;")) Then ' IF  ĝ Contains In Ledger Names
                            Try
                                Response_ = Response_.Replace("?", "ĝ")
                            Catch ex As Exception
                            End Try
                            Try
                                Response_ = Response_.Replace("�", "ĝ")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#293;")) Then ' IF  ĥ Contains In Ledger Names
                            Try
                                Response_ = Response_.Replace("?", "ĥ")
                            Catch ex As Exception
                            End Try
                            Try
                                Response_ = Response_.Replace("�", "ĥ")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#238;")) Then ' IF  î Contains In Ledger Names
                            Try
                                Response_ = Response_.Replace("?", "î")
                            Catch ex As Exception
                            End Try
                            Try
                                Response_ = Response_.Replace("�", "î")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#309;")) Then ' IF  ĵ Contains In Ledger Names
                            Try
                                Response_ = Response_.Replace("?", "ĵ")
                            Catch ex As Exception
                            End Try
                            Try
                                Response_ = Response_.Replace("�", "ĵ")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#244;")) Then ' IF  ô Contains In Ledger Names
                            Try
                                Response_ = Response_.Replace("?", "ô")
                            Catch ex As Exception
                            End Try
                            Try
                                Response_ = Response_.Replace("�", "ô")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#349;")) Then ' IF  ŝ Contains In Ledger Names
                            Try
                                Response_ = Response_.Replace("?", "ŝ")
                            Catch ex As Exception
                            End Try
                            Try
                                Response_ = Response_.Replace("�", "ŝ")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#251;")) Then ' IF  û Contains In Ledger Names
                            Try
                                Response_ = Response_.Replace("?", "û")
                            Catch ex As Exception
                            End Try
                            Try
                                Response_ = Response_.Replace("�", "û")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#373;")) Then ' IF  ŵ Contains In Ledger Names
                            Try
                                Response_ = Response_.Replace("?", "ŵ")
                            Catch ex As Exception
                            End Try
                            Try
                                Response_ = Response_.Replace("�", "ŵ")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#375;")) Then ' IF  ŷ Contains In Ledger Names
                            Try
                                Response_ = Response_.Replace("?", "ŷ")
                            Catch ex As Exception
                            End Try
                            Try
                                Response_ = Response_.Replace("�", "ŷ")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#7825;")) Then ' IF  ẑ Contains In Ledger Names
                            Try
                                Response_ = Response_.Replace("?", "ẑ")
                            Catch ex As Exception
                            End Try
                            Try
                                Response_ = Response_.Replace("�", "ẑ")
                            Catch ex As Exception
                            End Try
                        Else
                            ' With no escaped letter in the name, every "?" in the reply is
                            ' removed. Here U+FFFD characters are left as they are.
                            Response_ = Response_.Replace("?", "")
                        End If
                    Catch ex As Exception
                    End Try

                    Try
                        ' HttpReplace takes no argument and is called again after this block, so
                        ' on the normal path it runs twice per ledger.
                        Call HttpReplace()
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    ' Reached only from the request-building and fetch block. The bar is ended and
                    ' screen updating restored before Exit Sub skips the export entirely.
                    EndProgressBar()
                    MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try

                Try
                    ' The second HttpReplace call, made outside the connection-error handler, so a
                    ' failure here is ignored.
                    Call HttpReplace()
                Catch ex As Exception
                End Try

                ' Called once per ledger, after the fetch and before parsing.
                EndProgressBar()

                ' Ledger still holds the encoded form here, so a name with '&' is shown with
                ' "&amp;".
                Call processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")
                ' A reply of Nothing skips this ledger, and the next checked ledger is fetched.
                If (Response_ = Nothing) Then
                    ' In Visual Basic, a String compared with = Nothing is also true for "", so an
                    ' empty reply is skipped the same way.
                    EndProgressBar()
                    Continue For
                End If
                Try
                    Dim input As String = Response_
                    ' Encoded CR/LF pairs, single CR or LF, and "&quot;" are removed from the raw
                    ' text before parsing. As a result, multi-line narrations are joined without
                    ' separators and quotes disappear from every field.
                    Dim pattern As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    Dim result As String = pattern.Replace(input, "")

                    ' Only written back when the regex succeeds. Otherwise the unfiltered reply
                    ' goes on to parsing.
                    Response_ = result
                Catch ex As Exception
                End Try

                Try
                    ' Character 5 is a control character that XML 1.0 does not allow, so
                    ' XmlDocument would reject the text. Each one is turned into a space.
                    Response_ = Response_.Replace(Chr(5), " ")
                Catch ex As Exception
                End Try

                Try
                    '------ Load Response XML
                    Dim XMLDOC As New XmlDocument
                    Try
                        ' If the reply does not parse, GetNewXMLFile writes a file that is then
                        ' loaded from the T_CAAT folder. That file is deleted near the end of this
                        ' method. If this second load also fails, the outer catch shows it and
                        ' drops the rest of this ledger's vouchers.
                        XMLDOC.Load(New IO.StringReader(Response_))
                    Catch ex As Exception
                        Call GetNewXMLFile(Response_)
                        ' The fallback reads a fixed path under pfFolderPath. A second ledger that
                        ' also needs the fallback reuses the same file name.
                        XMLDOC.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                    End Try

                    '------ Load Vouchers Into Grid
                    Dim VoucherNodes As XmlNodeList
                    ' Absolute path from the root. A reply with no VOUCHER elements gives an empty
                    ' list, so the ledger adds no rows.
                    VoucherNodes = XMLDOC.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")

                    Dim XMLNod As XmlNode
                    For Each XMLNod In VoucherNodes

                        ' Every per-voucher value is declared inside the loop, so nothing carries
                        ' over from the previous voucher. The exceptions are the two shared GST
                        ' fields reset below.
                        Dim Col1_Date As String = ""
                        Dim Col1_Date_Format As String = Nothing

                        Dim Col2_VchType As String = ""
                        Dim Col3_VchNo As String = ""
                        Dim Col4_PartyLedgerName As String = ""
                        Dim Col5_Narration As String = Nothing

                        ' Defaults to "NO", so a voucher whose ISOPTIONAL node cannot be read is
                        ' treated as not optional.
                        Dim Col_ISOPTIONAL As String = "NO"

                        Dim Col5_Narration_Split_DRCR As String() = Nothing
                        ' These are form fields, so they must be reset for each voucher, or one
                        ' voucher's GST ledgers would keep the next one's rows.
                        LedgerNameContainsGST = Nothing
                        LedgerNameContainsGST_Count = 0

                        '---------- Load Voucher 

                        Try
                            ' These reads share one Try. If a node is missing, SelectSingleNode
                            ' returns Nothing, the InnerText access throws, and every later read
                            ' in the block is skipped. A voucher with no VOUCHERNUMBER therefore
                            ' keeps "" and its rows are deleted by the blank-number filter at the
                            ' end.
                            Col1_Date = XMLNod.SelectSingleNode("DATE").InnerText
                            Col2_VchType = XMLNod.SelectSingleNode("VOUCHERTYPENAME").InnerText
                            Try
                                ' Continue For moves to the next voucher before any grid row is
                                ' added, so Attendance vouchers never appear.
                                If Col2_VchType = "Attendance" Then
                                    Continue For
                                End If
                            Catch ex As Exception
                            End Try
                            Col3_VchNo = XMLNod.SelectSingleNode("VOUCHERNUMBER").InnerText
                            Col_ISOPTIONAL = XMLNod.SelectSingleNode("ISOPTIONAL").InnerText
                            ' The check ignores case. The prefix also keeps an optional voucher's
                            ' number cell non-blank unless the GST test blanks it.
                            If LCase(Col_ISOPTIONAL) = LCase("Yes") Then
                                Col3_VchNo = "(Optional) " & Col3_VchNo
                            End If

                        Catch ex As Exception
                        End Try

                        Try
                            ' A voucher without PARTYNAME keeps "" in the party column.
                            Col4_PartyLedgerName = XMLNod.SelectSingleNode("PARTYNAME").InnerText
                        Catch ex As Exception
                        End Try

                        Try
                            Col5_Narration = XMLNod.SelectSingleNode("NARRATION").InnerText
                            ' This removes the literal text "&#13;&#10;" from the parsed
                            ' narration, not CR or LF characters.
                            Col5_Narration = Col5_Narration.Replace("&#13;&#10;", "")
                        Catch ex As Exception
                        End Try

                        Try
                            ' DATE is expected as YYYYMMDD. Substring(6,2) gives DD,
                            ' Substring(4,2) gives MM and Substring(0,4) gives YYYY. CDate on
                            ' "DD/MM/YYYY" serves only as a check, since its result is overwritten
                            ' on the next line.
                            If Not (Col1_Date Is Nothing) AndAlso Col1_Date <> "" Then

                                'Converting Date into Indian Date Format
                                Col1_Date_Format = CDate((Col1_Date.Substring(6, 2) & "/" & Col1_Date.Substring(4, 2) & "/" & Col1_Date.Substring(0, 4)))

                                ' The stored value is DD, getMonthName(MM) and YYYY joined by
                                ' single spaces.
                                Col1_Date_Format = Col1_Date.Substring(6, 2) & " " & getMonthName(Col1_Date.Substring(4, 2)) & " " & Col1_Date.Substring(0, 4)

                            End If
                        Catch ex As Exception
                            ' Reached when CDate or getMonthName throws. If DATE is shorter than
                            ' eight characters, Substring throws again here and the outer catch
                            ' abandons the rest of this ledger.
                            Col1_Date_Format = Col1_Date.Substring(6, 2) & " " & getMonthName(Col1_Date.Substring(4, 2)) & " " & Col1_Date.Substring(0, 4)
                        End Try

                        Try
                            DGV_DisplayExt.Refresh()
                            ' The column count is set before every added row. Any exception is
                            ' ignored and the row is still added.
                            DGV_DisplayExt.ColumnCount = 8
                        Catch ex As Exception
                        End Try
                        ' Column order: 0 date, 1 ledger, 2 voucher type, 3 voucher number, 4 and
                        ' 5 amounts, 6 party, 7 narration. Each new row is addressed as RowCount -
                        ' 1.
                        DGV_DisplayExt.Rows.Add()
                        DGV_DisplayExt.Rows((DGV_DisplayExt.RowCount - 1)).Cells(0).Value = Col1_Date_Format
                        DGV_DisplayExt.Rows((DGV_DisplayExt.RowCount - 1)).Cells(2).Value = Col2_VchType
                        DGV_DisplayExt.Rows((DGV_DisplayExt.RowCount - 1)).Cells(3).Value = Col3_VchNo
                        DGV_DisplayExt.Rows((DGV_DisplayExt.RowCount - 1)).Cells(6).Value = Col4_PartyLedgerName
                        ' The narration is written only on the voucher's first row. Rows added for
                        ' further ledger lines leave column 7 empty.
                        DGV_DisplayExt.Rows((DGV_DisplayExt.RowCount - 1)).Cells(7).Value = Col5_Narration

                        ' LEDGERENTRIES.LIST
                        Dim XMLNod_ As XmlNodeList = XMLNod.SelectNodes("LEDGERENTRIES.LIST")
                        ' The counter is not reset between the three entry lists below. Only the
                        ' very first entry of the voucher, from whichever list, fills the row
                        ' added above, and each later entry adds its own row.
                        Dim XMLNode_Count As Integer = 0
                        For Each XMLNod_A As XmlNode In XMLNod_
                            ' The first entry fills the ledger and amount cells of the row already
                            ' holding the voucher header.
                            If XMLNode_Count = 0 Then
                                Dim Col5_LedgerName As String = ""
                                Dim Col6_Amt As String = ""
                                Try
                                    ' If LEDGERNAME is missing, the exception skips the GST
                                    ' append, the count and the AMOUNT read. The row then gets an
                                    ' empty ledger name and an empty credit amount.
                                    Col5_LedgerName = XMLNod_A.SelectSingleNode("LEDGERNAME").InnerText
                                    LedgerNameContainsGST &= Col5_LedgerName & " , "
                                    LedgerNameContainsGST_Count = (LedgerNameContainsGST_Count + 1)
                                    Col6_Amt = XMLNod_A.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                DGV_DisplayExt.Rows((DGV_DisplayExt.RowCount - 1)).Cells(1).Value = Col5_LedgerName
                                ' A minus sign sends the amount to column 4 (labelled Dr Amt in
                                ' the alignment block below). Otherwise it goes to column 5. For
                                ' example, "-1500.00" places "1500.00" in column 4.
                                If Col6_Amt.Contains("-") Then
                                    If Col6_Amt.Contains("=") Then
                                        ' For text "A=-₹ B", Split gives {"A", "-₹ B"} and column
                                        ' 4 gets "B". Only element 1 is used, so with two '='
                                        ' signs anything after the second is dropped.
                                        Col5_Narration_Split_DRCR = Col6_Amt.Split("="c)
                                        DGV_DisplayExt.Rows((DGV_DisplayExt.RowCount - 1)).Cells(4).Value = Col5_Narration_Split_DRCR(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows((DGV_DisplayExt.RowCount - 1)).Cells(4).Value = Col6_Amt.Replace("-", "")
                                    End If
                                Else
                                    If Col6_Amt.Contains("=") Then
                                        Col5_Narration_Split_DRCR = Col6_Amt.Split("="c)
                                        ' Positive form of the same split. For "A= ₹ B", element 1
                                        ' is " ₹ B" and column 5 gets "B".
                                        DGV_DisplayExt.Rows((DGV_DisplayExt.RowCount - 1)).Cells(5).Value = Col5_Narration_Split_DRCR(1).Replace(" ₹ ", "")
                                    Else
                                        ' A plain positive amount is stored as it is. The cleaning
                                        ' pass after the loop strips any non-digits.
                                        DGV_DisplayExt.Rows((DGV_DisplayExt.RowCount - 1)).Cells(5).Value = Col6_Amt
                                    End If
                                End If
                            Else
                                ' Every entry after the first adds a row that repeats date, type,
                                ' number and party. This is why the GST step can blank exactly
                                ' XMLNode_Count rows.
                                Try
                                    DGV_DisplayExt.Refresh()
                                    DGV_DisplayExt.ColumnCount = 8
                                Catch ex As Exception
                                End Try
                                DGV_DisplayExt.Rows.Add()
                                DGV_DisplayExt.Rows((DGV_DisplayExt.RowCount - 1)).Cells(0).Value = Col1_Date_Format
                                DGV_DisplayExt.Rows((DGV_DisplayExt.RowCount - 1)).Cells(2).Value = Col2_VchType
                                DGV_DisplayExt.Rows((DGV_DisplayExt.RowCount - 1)).Cells(3).Value = Col3_VchNo
                                DGV_DisplayExt.Rows((DGV_DisplayExt.RowCount - 1)).Cells(6).Value = Col4_PartyLedgerName

                                Dim Col5_LedgerName As String = ""
                                Dim Col6_Amt As String = ""
                                Try
                                    Col5_LedgerName = XMLNod_A.SelectSingleNode("LEDGERNAME").InnerText
                                    LedgerNameContainsGST &= Col5_LedgerName & " , "
                                    LedgerNameContainsGST_Count = (LedgerNameContainsGST_Count + 1)
                                    Col6_Amt = XMLNod_A.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                DGV_DisplayExt.Rows((DGV_DisplayExt.RowCount - 1)).Cells(1).Value = Col5_LedgerName
                                If Col6_Amt.Contains("-") Then
                                    If Col6_Amt.Contains("=") Then
                                        Col5_Narration_Split_DRCR = Col6_Amt.Split("="c)
                                        DGV_DisplayExt.Rows((DGV_DisplayExt.RowCount - 1)).Cells(4).Value = Col5_Narration_Split_DRCR(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows((DGV_DisplayExt.RowCount - 1)).Cells(4).Value = Col6_Amt.Replace("-", "")
                                    End If
                                Else
                                    If Col6_Amt.Contains("=") Then
                                        Col5_Narration_Split_DRCR = Col6_Amt.Split("="c)
                                        DGV_DisplayExt.Rows((DGV_DisplayExt.RowCount - 1)).Cells(5).Value = Col5_Narration_Split_DRCR(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows((DGV_DisplayExt.RowCount - 1)).Cells(5).Value = Col6_Amt
                                    End If
                                End If
                            End If

                            XMLNode_Count = (XMLNode_Count + 1)
                        Next

                        ' ALLLEDGERENTRIES.LIST
                        Try
                            ' Entries under ALLLEDGERENTRIES.LIST are added the same way. They
                            ' continue the counter from LEDGERENTRIES.LIST, so a voucher carrying
                            ' both lists gets rows for both.
                            Dim ALL_XMLNod_ As XmlNodeList = XMLNod.SelectNodes("ALLLEDGERENTRIES.LIST")
                            For Each XMLNod_A1 As XmlNode In ALL_XMLNod_
                                ' True only when the voucher had no LEDGERENTRIES.LIST entries, so
                                ' this entry takes over the header row.
                                If XMLNode_Count = 0 Then
                                    Dim Col5_LedgerName As String = ""
                                    Dim Col6_Amt As String = ""
                                    Try
                                        Col5_LedgerName = XMLNod_A1.SelectSingleNode("LEDGERNAME").InnerText
                                        LedgerNameContainsGST &= Col5_LedgerName & " , "
                                        LedgerNameContainsGST_Count = (LedgerNameContainsGST_Count + 1)
                                        Col6_Amt = XMLNod_A1.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows((DGV_DisplayExt.RowCount - 1)).Cells(1).Value = Col5_LedgerName
                                    If Col6_Amt.Contains("-") Then
                                        If Col6_Amt.Contains("=") Then
                                            Col5_Narration_Split_DRCR = Col6_Amt.Split("="c)
                                            DGV_DisplayExt.Rows((DGV_DisplayExt.RowCount - 1)).Cells(4).Value = Col5_Narration_Split_DRCR(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows((DGV_DisplayExt.RowCount - 1)).Cells(4).Value = Col6_Amt.Replace("-", "")
                                        End If
                                    Else
                                        If Col6_Amt.Contains("=") Then
                                            Col5_Narration_Split_DRCR = Col6_Amt.Split("="c)
                                            DGV_DisplayExt.Rows((DGV_DisplayExt.RowCount - 1)).Cells(5).Value = Col5_Narration_Split_DRCR(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows((DGV_DisplayExt.RowCount - 1)).Cells(5).Value = Col6_Amt
                                        End If
                                    End If
                                Else
                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 8
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows.Add()
                                    DGV_DisplayExt.Rows((DGV_DisplayExt.RowCount - 1)).Cells(0).Value = Col1_Date_Format
                                    DGV_DisplayExt.Rows((DGV_DisplayExt.RowCount - 1)).Cells(2).Value = Col2_VchType
                                    DGV_DisplayExt.Rows((DGV_DisplayExt.RowCount - 1)).Cells(3).Value = Col3_VchNo
                                    DGV_DisplayExt.Rows((DGV_DisplayExt.RowCount - 1)).Cells(6).Value = Col4_PartyLedgerName

                                    Dim Col5_LedgerName As String = ""
                                    Dim Col6_Amt As String = ""
                                    Try
                                        Col5_LedgerName = XMLNod_A1.SelectSingleNode("LEDGERNAME").InnerText
                                        LedgerNameContainsGST &= Col5_LedgerName & " , "
                                        LedgerNameContainsGST_Count = (LedgerNameContainsGST_Count + 1)
                                        Col6_Amt = XMLNod_A1.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows((DGV_DisplayExt.RowCount - 1)).Cells(1).Value = Col5_LedgerName
                                    If Col6_Amt.Contains("-") Then
                                        If Col6_Amt.Contains("=") Then
                                            Col5_Narration_Split_DRCR = Col6_Amt.Split("="c)
                                            DGV_DisplayExt.Rows((DGV_DisplayExt.RowCount - 1)).Cells(4).Value = Col5_Narration_Split_DRCR(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows((DGV_DisplayExt.RowCount - 1)).Cells(4).Value = Col6_Amt.Replace("-", "")
                                        End If
                                    Else
                                        If Col6_Amt.Contains("=") Then
                                            Col5_Narration_Split_DRCR = Col6_Amt.Split("="c)
                                            DGV_DisplayExt.Rows((DGV_DisplayExt.RowCount - 1)).Cells(5).Value = Col5_Narration_Split_DRCR(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows((DGV_DisplayExt.RowCount - 1)).Cells(5).Value = Col6_Amt
                                        End If
                                    End If
                                End If

                                XMLNode_Count = (XMLNode_Count + 1)
                            Next
                        Catch ex As Exception
                        End Try

                        ' ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST
                        Try
                            ' Ledger allocations nested inside inventory entries are matched by
                            ' this relative path. They are handled exactly like the two lists
                            ' above and keep the same counter.
                            Dim ALL_XMLNod_ As XmlNodeList = XMLNod.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                            For Each XMLNod_A1 As XmlNode In ALL_XMLNod_
                                If XMLNode_Count = 0 Then
                                    Dim Col5_LedgerName As String = ""
                                    Dim Col6_Amt As String = ""
                                    Try
                                        Col5_LedgerName = XMLNod_A1.SelectSingleNode("LEDGERNAME").InnerText
                                        LedgerNameContainsGST &= Col5_LedgerName & " , "
                                        LedgerNameContainsGST_Count = (LedgerNameContainsGST_Count + 1)
                                        Col6_Amt = XMLNod_A1.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows((DGV_DisplayExt.RowCount - 1)).Cells(1).Value = Col5_LedgerName
                                    If Col6_Amt.Contains("-") Then
                                        If Col6_Amt.Contains("=") Then
                                            Col5_Narration_Split_DRCR = Col6_Amt.Split("="c)
                                            DGV_DisplayExt.Rows((DGV_DisplayExt.RowCount - 1)).Cells(4).Value = Col5_Narration_Split_DRCR(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows((DGV_DisplayExt.RowCount - 1)).Cells(4).Value = Col6_Amt.Replace("-", "")
                                        End If
                                    Else
                                        If Col6_Amt.Contains("=") Then
                                            Col5_Narration_Split_DRCR = Col6_Amt.Split("="c)
                                            DGV_DisplayExt.Rows((DGV_DisplayExt.RowCount - 1)).Cells(5).Value = Col5_Narration_Split_DRCR(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows((DGV_DisplayExt.RowCount - 1)).Cells(5).Value = Col6_Amt
                                        End If
                                    End If
                                Else
                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 8
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows.Add()
                                    DGV_DisplayExt.Rows((DGV_DisplayExt.RowCount - 1)).Cells(0).Value = Col1_Date_Format
                                    DGV_DisplayExt.Rows((DGV_DisplayExt.RowCount - 1)).Cells(2).Value = Col2_VchType
                                    DGV_DisplayExt.Rows((DGV_DisplayExt.RowCount - 1)).Cells(3).Value = Col3_VchNo
                                    DGV_DisplayExt.Rows((DGV_DisplayExt.RowCount - 1)).Cells(6).Value = Col4_PartyLedgerName

                                    Dim Col5_LedgerName As String = ""
                                    Dim Col6_Amt As String = ""
                                    Try
                                        Col5_LedgerName = XMLNod_A1.SelectSingleNode("LEDGERNAME").InnerText
                                        LedgerNameContainsGST &= Col5_LedgerName & " , "
                                        LedgerNameContainsGST_Count = (LedgerNameContainsGST_Count + 1)
                                        Col6_Amt = XMLNod_A1.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows((DGV_DisplayExt.RowCount - 1)).Cells(1).Value = Col5_LedgerName
                                    If Col6_Amt.Contains("-") Then
                                        If Col6_Amt.Contains("=") Then
                                            Col5_Narration_Split_DRCR = Col6_Amt.Split("="c)
                                            DGV_DisplayExt.Rows((DGV_DisplayExt.RowCount - 1)).Cells(4).Value = Col5_Narration_Split_DRCR(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows((DGV_DisplayExt.RowCount - 1)).Cells(4).Value = Col6_Amt.Replace("-", "")
                                        End If
                                    Else
                                        If Col6_Amt.Contains("=") Then
                                            Col5_Narration_Split_DRCR = Col6_Amt.Split("="c)
                                            DGV_DisplayExt.Rows((DGV_DisplayExt.RowCount - 1)).Cells(5).Value = Col5_Narration_Split_DRCR(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows((DGV_DisplayExt.RowCount - 1)).Cells(5).Value = Col6_Amt
                                        End If
                                    End If
                                End If

                                XMLNode_Count = (XMLNode_Count + 1)
                            Next
                        Catch ex As Exception
                        End Try

                        Try
                            ' A voucher keeps its number only if the joined names of its ledger
                            ' lines contain IGST, CGST or SGST in any letter case, so mixed-case
                            ' forms such as "Cgst" also match. If no match is found,
                            ' the number is blanked on the last XMLNode_Count rows, one for each
                            ' ledger line, named or not. Those are the rows this voucher just
                            ' added, so the filter-and-delete step further down removes the whole
                            ' voucher.
                            If ((LedgerNameContainsGST.ToUpper().Contains("IGST") = True) Or (LedgerNameContainsGST.ToUpper().Contains("CGST") = True) Or (LedgerNameContainsGST.ToUpper().Contains("SGST") = True)) Then

                            Else
                                ' Example: three ledger lines give XMLNode_Count 3, so rows
                                ' RowCount-1, -2 and -3 lose their number. A voucher with no lines
                                ' leaves LedgerNameContainsGST as Nothing, ToUpper throws, the
                                ' catch ignores it, and the single row keeps its number.
                                For i1 As Integer = 1 To XMLNode_Count
                                    DGV_DisplayExt.Rows((DGV_DisplayExt.RowCount - i1)).Cells(3).Value = ""
                                Next
                            End If
                        Catch ex As Exception
                        End Try
                    Next
                Catch ex As Exception
                    ' Any uncaught error while parsing or loading ends this ledger's vouchers;
                    ' rows already added stay in the grid, and the loop continues with the next
                    ' checked ledger.
                    MessageBox.Show("Error in reading " & Ledger & " Transactions: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Try
            Next

            ' Load For Amount Format To control ; or .
            Try
                ' Runs once over the whole grid after all ledgers are loaded. Cells never written,
                ' such as column 4 on a credit row, are Nothing and are skipped.
                For i As Integer = 0 To (DGV_DisplayExt.Rows.Count - 1)

                    If DGV_DisplayExt.Rows(i).Cells(4).Value IsNot Nothing Then

                        'revert value from accountant text delimeter 
                        DGV_DisplayExt.Rows(i).Cells(4).Value = DGV_DisplayExt.Rows(i).Cells(4).Value.ToString().Replace("-", "")

                        ' The value read back here has already had its minus signs removed by the
                        ' line above.
                        Dim inputString As String = CType(DGV_DisplayExt.Rows(i).Cells(4).Value, String)

                        ' A String compared <> Nothing is False for "", so empty cells skip the
                        ' character loop and are written back as "".
                        If inputString <> Nothing Then
                            ' For Each walks the original string while inputString is replaced.
                            ' Replace drops every copy of an unwanted character at once, so "₹
                            ' 1,500.00" ends as "1500.00".
                            For Each c As Char In inputString
                                Select Case c
                                    Case "0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c, "."c
                                        ' Do nothing
                                    Case Else
                                        inputString = inputString.Replace(c, String.Empty)
                                End Select
                            Next
                        End If

                        ' The cell now holds a string of digits and dots only, not a number.
                        DGV_DisplayExt.Rows(i).Cells(4).Value = inputString
                    End If

                    If DGV_DisplayExt.Rows(i).Cells(5).Value IsNot Nothing Then
                        ' Column 5 gets the same filter. Minus signs are removed by the character
                        ' test itself.
                        Dim inputString As String = CType(DGV_DisplayExt.Rows(i).Cells(5).Value, String)

                        If inputString <> Nothing Then
                            For Each c As Char In inputString
                                Select Case c
                                    Case "0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c, "."c
                                        ' Do nothing
                                    Case Else
                                        inputString = inputString.Replace(c, String.Empty)
                                End Select
                            Next
                        End If

                        DGV_DisplayExt.Rows(i).Cells(5).Value = inputString
                    End If

                Next
            Catch ex As Exception
            End Try

            ' Right-aligns the two amount columns in the grid view. The Excel sheet is aligned
            ' separately below.
            DGV_DisplayExt.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_DisplayExt.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            ' GFName is a form field set here to a fixed name. Nothing else in this method reads
            ' it.
            GFName = "DayBook_Extract"

            ' With no rows at all, a sheet holding only a bold "No Records Found" is added and the
            ' method ends.
            If (DGV_DisplayExt.RowCount = 0) Then
                Call EndProgressBar()
                Dim wsNew1 As Object
                ' Worksheets.Add places the new sheet after the active one and makes it active, so
                ' the ActiveSheet calls that follow act on it.
                wsNew1 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim Year As String = "IncomeVchWithGST"
                Try
                    ' If ListOfSheetNames or the rename throws, the sheet keeps Excel's default
                    ' name.
                    SheetFileName = ListOfSheetNames(Year)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.Font.Bold = True
                Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
                ' Leaving here skips the filter, temp-file deletion and final formatting below.
                ' ScreenUpdating and DisplayAlerts are left as set at the start.
                Exit Sub
            End If

            Dim wsNew As Object
            ' Same sheet creation as the empty case. Every later step in this method relies on
            ' this sheet staying active.
            wsNew = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim year1 As String = "IncomeVchWithGST"
            Try
                SheetFileName = ListOfSheetNames(year1)
                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
            Catch ex As Exception
            End Try

            'Worksheet Header Delimeters Color
            Try
                ' Called before the header row is written, and any error is ignored.
                Call Delimiters()
            Catch ex As Exception
            End Try

            ' Writes the grid's header texts into row 1, one cell per grid column, starting at
            ' column A.
            For i As Integer = 0 To (DGV_DisplayExt.Columns.Count - 1)
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, (i + 1)) = DGV_DisplayExt.Columns(i).HeaderText.ToString()
            Next

            Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            With xlWorkSheet
                ' Bolds all of row 1, the header row written just above.
                .Range("A1", misValue).EntireRow.Font.Bold = True

                ' Headers are left out of the copy, since row 1 already holds them.
                DGV_DisplayExt.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_DisplayExt.SelectAll()
                Dim data As String = TryCast(DGV_DisplayExt.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                ' The grid's tab-separated Unicode text replaces whatever was on the Windows
                ' clipboard.
                System.Windows.Forms.Clipboard.SetText(data, System.Windows.Forms.TextDataFormat.UnicodeText)
                Globals.ThisAddIn.Application.ActiveSheet.Range("A3").Select()
                ' Pasting at A3 puts the first voucher row on row 3, so row 2 gets nothing from
                ' this paste.
                Globals.ThisAddIn.Application.ActiveSheet.Paste()
            End With
            ' releaseObject1 is passed the worksheet reference taken above, once the paste is
            ' done.
            releaseObject1(xlWorkSheet)

            'Format
            With (Globals.ThisAddIn.Application.ActiveSheet)
                ' Colour 33 is taken from the workbook's colour palette.
                .Tab.ColorIndex = 33

                'Auto Fit
                .columns.autofit

                'Color and Alignment
                .UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                ' Left alignment is set for the whole used range first. The per-column alignments
                ' further down then override it.
                .UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                .Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft

                .Rows(2).Select
                ' FreezePanes on a selection of row 2 freezes the rows above it, so header row 1
                ' stays in view while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            End With

            With Globals.ThisAddIn.Application.ActiveSheet
                .cells(1, 1).select
                .Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                .Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                .cells(1, 1).EntireRow.font.bold = True
                .columns.autofit
            End With

            With Globals.ThisAddIn.Application.ActiveSheet
                ' Each used column wider than 80 is capped at 80 with wrapping turned on, so long
                ' ledger names or narrations wrap instead of widening the sheet.
                For i As Object = 0 To (.UsedRange.columns.count - 1)
                    .cells(1, i + 1).entirecolumn.select
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        .cells(1, i + 1).entirecolumn.wraptext = True
                    End If
                    .cells(1, i + 1).select
                Next
            End With

            With Globals.ThisAddIn.Application
                Try
                    .Cells(1, 1).EntireColumn.Select()
                    ' Alignments follow the grid column order A to H: dates, numbers and amounts
                    ' right, text left. Whole columns are selected, so the header cells change too
                    ' until row 1 is re-centred at the end.
                    .Selection.HorizontalAlignment = XlHAlign.xlHAlignRight 'Date

                    .Cells(1, 2).EntireColumn.Select()
                    .Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft 'Ledger

                    .Cells(1, 3).EntireColumn.Select()
                    .Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft 'Type

                    .Cells(1, 4).entirecolumn.select
                    .Selection.HorizontalAlignment = XlHAlign.xlHAlignRight 'No

                    .Cells(1, 5).entirecolumn.select
                    .Selection.HorizontalAlignment = XlHAlign.xlHAlignRight 'Dr Amt

                    .Cells(1, 6).entirecolumn.select
                    .Selection.HorizontalAlignment = XlHAlign.xlHAlignRight 'Cr Amt

                    .Cells(1, 7).EntireColumn.Select()
                    .Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft 'Party

                    .Cells(1, 8).EntireColumn.Select()
                    .Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft 'Narration
                    .Cells(1, 1).select
                Catch ex As Exception
                    Dim Err_ = ex
                End Try

            End With

            Try
                With Globals.ThisAddIn.Application.ActiveSheet

                    'Comma Style
                    .Columns("E:F").EntireColumn.Select()
                    ' The comma style applies only to E and F, the two amount columns.
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"

                End With
            Catch ex As Exception
                Dim Err_ = ex
            End Try

            With Globals.ThisAddIn.Application.ActiveSheet
                .cells(1, 1).select
            End With

            '---------- ProgressBar Value Set To End 
            EndProgressBar()

            Try
                ' Removes the fallback file written by GetNewXMLFile, if any ledger needed it. If
                ' deletion fails, the file stays for the next run to overwrite.
                If System.IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") = True Then
                    System.IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
                Dim Err_ = ex
            End Try

            ' Called after the manual freeze above, and outside any Try, so an error here is
            ' handled by the outer catch.
            Call FreezeHeaderRow()

            Try
                ' HormoniseColName takes no argument and runs against the sheet that is active at
                ' this point.
                Call HormoniseColName()
            Catch ex As Exception
                Dim Err_ = ex
            End Try

        Catch ex As Exception
            ' After an error, the method stops here, so the tidy steps below do not run on
            ' whichever sheet is active at that point.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            ' Restored here because the tidy steps below are skipped on this path.
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Dim Err_ = ex
            EndProgressBar()
            MessageBox.Show("Error in Extraction: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try

        Try
            ' EmpRow runs outside the main Try, so it still runs after a normal finish, but not
            ' after an error.
            Call EmpRow()
        Catch ex As Exception
            Dim Err_ = ex
        End Try

        Try
            With Globals.ThisAddIn.Application
                ' Column H, the narration, is set to width 50 after the width cap above, so its
                ' own setting wins.
                .ActiveSheet.Columns("H:H").Select
                .Selection.columnWidth = 50
                With .Selection
                    .WrapText = True
                    .Orientation = 0
                    .AddIndent = False
                    .IndentLevel = 0
                    .ShrinkToFit = False
                    .ReadingOrder = Constants.xlContext
                    .MergeCells = False
                End With

                .ActiveSheet.Range("A1").Select
                ' Turns on AutoFilter for the table starting at A1. The next block depends on that
                ' filter being in place.
                .Selection.AutoFilter
            End With
        Catch ex As Exception
            Dim Err_ = ex
        End Try

        Try
            ' UsedRange starts at row 1 because of the header, so its row count is the last used
            ' row number. For example, header plus rows 3 to 40 gives "2:40".
            Dim LastRow As Integer = CType(Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count, Integer)
            Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & LastRow & "").Select()
            ' Field 4 is column D, the voucher number. The criterion "=" keeps only blank cells
            ' visible, which are the rows blanked for vouchers with no GST ledger and those with
            ' no number.
            Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$H$" & LastRow & "").AutoFilter(Field:=4, Criteria1:="=")
            ' The delete relies on Excel removing only the filtered, visible rows, so the rows
            ' with a voucher number survive.
            Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlUp)

            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' Clears the filter criteria so the remaining rows show again. If no filter was
            ' applied, this throws and the catch ignores it.
            Globals.ThisAddIn.Application.ActiveSheet.ShowAllData()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        Catch ex As Exception
            Dim Err_ = ex
        End Try

        Try
            ' CheckRecordsAvailableOrNot runs after the deletion, so it sees only the rows that
            ' are left.
            Call CheckRecordsAvailableOrNot()
        Catch ex As Exception
            Dim Err_ = ex
        End Try

        Call EndProgressBar()

        '---------------------Delete First Sheet------------------------------
        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            ' With alerts off, Excel does not ask for confirmation. Only an empty Sheet1 is
            ' deleted. If there is no sheet named Sheet1, the error is ignored.
            If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.Sheets("Sheet1").UsedRange) = 0 Then
                Globals.ThisAddIn.Application.Sheets("Sheet1").Delete()
            End If
        Catch ex As Exception
            Dim Err_ = ex
        End Try

        ' Re-centres and bolds header row 1 at the very end, after the whole-column alignments
        ' above changed it.
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select
        With Globals.ThisAddIn.Application.ActiveSheet
            .Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
            .Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
            .cells(1, 1).EntireRow.font.bold = True
        End With

    End Sub


End Class
