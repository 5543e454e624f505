' Builds an Excel sheet listing the vouchers of the ledgers checked in Chk_ListOfLedgers, and
' works through the form's shared fields rather than parameters. For each ledger, the name is
' escaped into an XML export request held in RequestXML, and Response_TallyRequest is called. The
' reply is repaired, cleaned and parsed, and one DGV_DisplayExt row is appended per voucher entry.
' The rows of any voucher where the ledger itself never appears with the wanted sign are then
' removed. After all ledgers, parent and primary-group names can be looked up over ODBC, amounts
' are cut down to digits and dots, and the grid is pasted through the clipboard into a new
' worksheet that is then formatted and filtered. The FSKeepDebits field chooses the kept sign: the
' addition-during-year method sets it, calls the sold-during-year method, and clears it again in a
' Finally block.
Imports System.IO
Imports WINCER_Tab.CustomTabControl
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Xml
Imports WINCER_PF
Imports System.Text.RegularExpressions

Partial Public Class Frm_Audit_MISDetails
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' For each checked ledger, this asks the accounting package for that ledger's vouchers and
    ''' adds one grid row per entry. A voucher is kept only if the ledger itself appears in it with
    ''' an amount that has no minus sign (with one, while FSKeepDebits is True). Parent and primary group are then filled in if asked for.
    ''' The grid is copied to a new sheet, which is formatted and filtered.
    ''' </summary>
    Private Sub ListOfLedgersDetails4VouchersFSSoldDuringYear()

        ' Within this method, only the connection-error exit turns ScreenUpdating back on, and
        ' DisplayAlerts is never restored.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' With alerts off, Excel does not stop to ask the user for confirmation partway through
        ' the sheet and column automation further down.
        Globals.ThisAddIn.Application.DisplayAlerts = False

        Try
            ' A failure here is ignored; the loop handles whatever is checked afterwards.
            SelectAll(Chk_ListOfLedgers)
        Catch ex As Exception

        End Try

        ' Rows from an earlier run are removed first, because the voucher filter later deletes
        ' rows from the end of the grid and counts on them belonging to the voucher just read.
        ' Setting DataSource to Nothing leaves the grid unbound, which Rows.Add and ColumnCount
        ' below need, since both throw on a data-bound grid.
        DGV_DisplayExt.Rows.Clear()
        DGV_DisplayExt.DataSource = Nothing

        Try

            StartProgressBar1()
            ' TmpVal carries one ledger's reply through every stage: character repair, removal of
            ' encoded line breaks, replacement of character 5, and the XML load. It is set back to
            ' Nothing just before each request.
            Dim TmpVal As String = Nothing

            RequestXML = Nothing
            ' CheckedItems is walked in list order, and each item's ToString gives the ledger
            ' name. Ledger, Org_Ledger, Tr_Led and RequestXML are not declared in this method, so
            ' they are form-level fields that other methods can also see, and they keep the last
            ' ledger's values after the loop ends.
            For Each COLLECTIONS As Object In Chk_ListOfLedgers.CheckedItems

                ' Org_Ledger keeps the name as listed, for matching LEDGERNAME in the response.
                ' Ledger is escaped for the request and also shows escaped in the progress
                ' message.
                Ledger = COLLECTIONS.ToString
                Org_Ledger = Ledger
                ' Tr_Led also receives the unescaped name; nothing later in this method reads it
                ' again.
                Tr_Led = Ledger

                ' Each check below runs in turn, so every listed character found is escaped:
                ' "R&D Ô" becomes "R&amp;D &#212;", and "<" becomes "&lt;". Double quotes are
                ' dropped because the name sits inside quotes in CHILDOF. Accented letters become
                ' decimal references of their code points, such as "&#202;" for "Ê".
                If Ledger.Contains("&") Then
                    ' Ampersands must be escaped before anything else. If this ran after the "<"
                    ' step or the accented-letter steps, the "&" inside "&lt;" or "&#212;" would
                    ' itself become "&amp;", giving "&amp;lt;" or "&amp;#212;" in the request.
                    Try
                        Ledger = Ledger.Replace("&", "&amp;")
                    Catch ex As Exception

                    End Try
                End If
                ' Replace on text with no "<" returns it unchanged, so no Contains test is needed
                ' here. ">" is left alone, which XML allows inside element text, and single quotes
                ' are kept because CHILDOF wraps the name in double quotes.
                Ledger = Ledger.Replace("<", "&lt;")
                If Ledger.Contains(Chr(34)) Then
                    Try
                        Ledger = Ledger.Replace(Chr(34), "")
                    Catch ex As Exception

                    End Try
                End If
                ' The accented-letter checks run in a fixed order, capitals first. The references
                ' they insert hold only "&", "#", digits and ";", none of which a later check
                ' looks for, so a later step never rewrites what an earlier one produced.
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
                ' Ẑ lies beyond the Latin-1 range, so its reference needs four digits; the
                ' lowercase check further down uses 7825 for ẑ.
                If Ledger.Contains("Ẑ") Then
                    Try
                        Ledger = Ledger.Replace("Ẑ", "&#7824;")
                    Catch ex As Exception

                    End Try
                End If
                ' Lowercase letters need their own checks because Contains and Replace compare
                ' characters exactly here, with no case folding.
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

                Try

                    ' Both options send the same request for this ledger's vouchers, from 1 April
                    ' of gReMinVal to 31 March of gReMaxVal, day first. With 2023 and 2024 that is
                    ' 01/04/2023 to 31/03/2024. If neither option is checked, RequestXML keeps its
                    ' earlier value: Nothing for the first ledger, otherwise the previous ledger's
                    ' request.
                    If Rb_TallyGateway.Checked = True Then
                        ' The collection asks for vouchers whose ledger entries include the ledger
                        ' named in CHILDOF, and FETCH lists the fields to return. gReMinVal and
                        ' gReMaxVal are joined into the date text as they stand. Whatever Ledger
                        ' holds after escaping is placed between the double quotes of CHILDOF.
                        RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>Vouchers of Party</ID></HEADER><BODY><DESC><STATICVARIABLES><EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=""Date"">""01/04/" & gReMinVal & """</SVFROMDATE><SVTODATE TYPE=""Date"">""31/03/" & gReMaxVal & """</SVTODATE></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No""><TYPE>VOUCHERS:LEDGER</TYPE><CHILDOF>""" & Ledger & """</CHILDOF><FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                    ElseIf Rb_Custom.Checked = True Then
                        ' This request text is identical to the gateway branch above, so the two
                        ' options differ only in which radio button leads here; a change to one
                        ' string must be copied to the other to keep them in step.
                        RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>Vouchers of Party</ID></HEADER><BODY><DESC><STATICVARIABLES><EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=""Date"">""01/04/" & gReMinVal & """</SVFROMDATE><SVTODATE TYPE=""Date"">""31/03/" & gReMaxVal & """</SVTODATE></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No""><TYPE>VOUCHERS:LEDGER</TYPE><CHILDOF>""" & Ledger & """</CHILDOF><FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                    End If

                    TmpVal = Nothing
                    ' RequestXML has just been set for this ledger when Response_TallyRequest is
                    ' called. An exception from this call is not caught locally and goes to the
                    ' connection-error Catch below, which ends the whole run.
                    TmpVal = Response_TallyRequest()

                    Try

                        If Ledger.Contains("&#194;") Then
                            Try
                                TmpVal = TmpVal.Replace("?", "Â")
                            Catch ex As Exception

                            End Try
                            Try
                                TmpVal = TmpVal.Replace("�", "Â")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#264;") Then
                            Try
                                TmpVal = TmpVal.Replace("?", "Ĉ")
                            Catch ex As Exception

                            End Try
                            Try
                                TmpVal = TmpVal.Replace("�", "Ĉ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#202;") Then
                            Try
                                TmpVal = TmpVal.Replace("?", "Ê")
                            Catch ex As Exception

                            End Try
                            Try
                                TmpVal = TmpVal.Replace("�", "Ê")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#284;") Then
                            Try
                                TmpVal = TmpVal.Replace("?", "Ĝ")
                            Catch ex As Exception

                            End Try
                            Try
                                TmpVal = TmpVal.Replace("�", "Ĝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#292;") Then
                            Try
                                TmpVal = TmpVal.Replace("?", "Ĥ")
                            Catch ex As Exception

                            End Try
                            Try
                                TmpVal = TmpVal.Replace("�", "Ĥ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#206;") Then
                            Try
                                TmpVal = TmpVal.Replace("?", "Î")
                            Catch ex As Exception

                            End Try
                            Try
                                TmpVal = TmpVal.Replace("�", "Î")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#308;") Then
                            Try
                                TmpVal = TmpVal.Replace("?", "Ĵ")
                            Catch ex As Exception

                            End Try
                            Try
                                TmpVal = TmpVal.Replace("�", "Ĵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#212;") Then
                            Try
                                TmpVal = TmpVal.Replace("?", "Ô")
                            Catch ex As Exception

                            End Try
                            Try
                                TmpVal = TmpVal.Replace("�", "Ô")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#348;") Then
                            Try
                                TmpVal = TmpVal.Replace("?", "Ŝ")
                            Catch ex As Exception

                            End Try
                            Try
                                TmpVal = TmpVal.Replace("�", "Ŝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#219;") Then
                            Try
                                TmpVal = TmpVal.Replace("?", "Û")
                            Catch ex As Exception

                            End Try
                            Try
                                TmpVal = TmpVal.Replace("�", "Û")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#372;") Then
                            Try
                                TmpVal = TmpVal.Replace("?", "Ŵ")
                            Catch ex As Exception

                            End Try
                            Try
                                TmpVal = TmpVal.Replace("�", "Ŵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#374;") Then
                            Try
                                TmpVal = TmpVal.Replace("?", "Ŷ")
                            Catch ex As Exception

                            End Try
                            Try
                                TmpVal = TmpVal.Replace("�", "Ŷ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#7824;") Then
                            Try
                                TmpVal = TmpVal.Replace("?", "Ẑ")
                            Catch ex As Exception

                            End Try
                            Try
                                TmpVal = TmpVal.Replace("�", "Ẑ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#226;") Then
                            Try
                                TmpVal = TmpVal.Replace("?", "â")
                            Catch ex As Exception

                            End Try
                            Try
                                TmpVal = TmpVal.Replace("�", "â")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#265;") Then
                            Try
                                TmpVal = TmpVal.Replace("?", "ĉ")
                            Catch ex As Exception

                            End Try
                            Try
                                TmpVal = TmpVal.Replace("�", "ĉ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#234;") Then
                            Try
                                TmpVal = TmpVal.Replace("?", "ê")
                            Catch ex As Exception

                            End Try
                            Try
                                TmpVal = TmpVal.Replace("�", "ê")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#285;") Then
                            Try
                                TmpVal = TmpVal.Replace("?", "ĝ")
                            Catch ex As Exception

                            End Try
                            Try
                                TmpVal = TmpVal.Replace("�", "ĝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#293;") Then
                            Try
                                TmpVal = TmpVal.Replace("?", "ĥ")
                            Catch ex As Exception

                            End Try
                            Try
                                TmpVal = TmpVal.Replace("�", "ĥ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#238;") Then
                            Try
                                TmpVal = TmpVal.Replace("?", "î")
                            Catch ex As Exception

                            End Try
                            Try
                                TmpVal = TmpVal.Replace("�", "î")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#309;") Then
                            Try
                                TmpVal = TmpVal.Replace("?", "ĵ")
                            Catch ex As Exception

                            End Try
                            Try
                                TmpVal = TmpVal.Replace("�", "ĵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#244;") Then
                            Try
                                TmpVal = TmpVal.Replace("?", "ô")
                            Catch ex As Exception

                            End Try
                            Try
                                TmpVal = TmpVal.Replace("�", "ô")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#349;") Then
                            Try
                                TmpVal = TmpVal.Replace("?", "ŝ")
                            Catch ex As Exception

                            End Try
                            Try
                                TmpVal = TmpVal.Replace("�", "ŝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#251;") Then
                            Try
                                TmpVal = TmpVal.Replace("?", "û")
                            Catch ex As Exception

                            End Try
                            Try
                                TmpVal = TmpVal.Replace("�", "û")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#373;") Then
                            Try
                                TmpVal = TmpVal.Replace("?", "ŵ")
                            Catch ex As Exception

                            End Try
                            Try
                                TmpVal = TmpVal.Replace("�", "ŵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#375;") Then
                            Try
                                TmpVal = TmpVal.Replace("?", "ŷ")
                            Catch ex As Exception

                            End Try
                            Try
                                TmpVal = TmpVal.Replace("�", "ŷ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#7825;") Then
                            Try
                                TmpVal = TmpVal.Replace("?", "ẑ")
                            Catch ex As Exception

                            End Try
                            Try
                                TmpVal = TmpVal.Replace("�", "ẑ")
                            Catch ex As Exception

                            End Try
                        Else
                            TmpVal = TmpVal.Replace("?", "")
                        End If
                    Catch ex As Exception

                    End Try

                    Try
                        ' HttpReplace takes no arguments and any return value is dropped, so it
                        ' cannot change TmpVal, which is local to this method. It is called once
                        ' here and once more just after this block, outside the connection-error
                        ' handler.
                        HttpReplace()
                    Catch ex As Exception

                    End Try

                Catch ex As Exception
                    ' A failure while fetching shows a message and leaves the whole method. Later
                    ' ledgers are not fetched and no sheet is written. ScreenUpdating is restored
                    ' here, DisplayAlerts is not.
                    EndProgressBar()
                    ' The repair steps and the HttpReplace call each have their own Catch, so an
                    ' exception arriving here comes from building the request or from
                    ' Response_TallyRequest.
                    MessageBox.Show("Error in Tally Connection: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try


                Try
                    HttpReplace()
                Catch ex As Exception

                End Try

                ' EndProgressBar runs here once for every ledger, before the extraction message
                ' and before the reply is checked for being empty.
                EndProgressBar()
                processThread.Show("Extracting " + Ledger + " Transactions...Please wait...")

                ' A VB string compares equal to Nothing when it is empty. So an empty response
                ' skips this ledger and moves on to the next one.
                If TmpVal = Nothing Then
                    EndProgressBar()
                    Continue For
                End If

                Try

                    Dim InputText As String = TmpVal
                    ' Encoded line breaks and &quot; are removed before parsing, so text loses its
                    ' line breaks and quote characters: "A&#13;&#10;B" becomes "AB".
                    Dim Regex As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    ' Each alternative is replaced with an empty string, so the order of the
                    ' alternatives does not change the result. A "&#13;" or "&#10;" alone is
                    ' removed as well as the pair. Removing "&quot;" inside an attribute value
                    ' leaves that value without quotes but still well-formed.
                    Dim customString As String = Regex.Replace(InputText, "")
                    TmpVal = customString

                Catch ex As Exception

                End Try

                Try
                    ' Character 5 is a control character XML 1.0 does not allow, and XmlDocument
                    ' would reject the text, so it becomes a space first.
                    TmpVal = TmpVal.Replace(Chr(5), " ")
                Catch ex As Exception

                End Try

                Try

                    ' A fresh XmlDocument for each ledger keeps vouchers from one reply out of the
                    ' next ledger's node list.
                    Dim doc = New XmlDocument()

                    Try

                        ' Loading from a StringReader reads text that is already decoded, so any
                        ' encoding named in an XML declaration in the reply is not used for
                        ' decoding.
                        doc.Load(New StringReader(TmpVal))

                    Catch ex As Exception

                        ' Text that still fails to parse is handed to GetNewXMLFile and read back
                        ' from test_Db.XML. If that load also fails, the rest of this ledger is
                        ' skipped.
                        GetNewXMLFile(TmpVal)
                        doc.Load(pfFolderPath + "\WINCER\T_CAAT\test_Db.XML")

                    End Try


                    ' The path is absolute from the document root. A reply whose root is not
                    ' ENVELOPE, or that has no vouchers at this exact depth, gives an empty list,
                    ' so this ledger adds no rows.
                    Dim node = doc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")

                    ' Each VOUCHER adds at least one row below. All of them are removed again at
                    ' the end of this body if no entry names the selected ledger with the wanted
                    ' sign.
                    For Each cd As XmlNode In node

                        ' SlNo counts the rows this voucher adds, so they can be removed as a
                        ' block later. It restarts at zero for each voucher.
                        Dim SlNo As Integer = 0

                        ' strArray collects the amounts of entries that name the selected ledger
                        ' with the wanted sign. Only its Count is used, as the keep-or-drop test
                        ' at the end of this voucher.
                        Dim strArray As New ArrayList

                        Dim Date_ As String = ""
                        Dim VoucherType As String = ""
                        Dim VoucherNum As String = ""
                        Dim FinalDate As String = Nothing
                        Dim IsOptional As String = "NO"

                        Try

                            ' If DATE is missing, InnerText throws before VOUCHERTYPENAME is read.
                            ' Date_, type and number then all stay blank, and the voucher is still
                            ' processed with empty date, type and number cells.
                            Date_ = cd.SelectSingleNode("DATE").InnerText
                            VoucherType = cd.SelectSingleNode("VOUCHERTYPENAME").InnerText

                            Try
                                ' Attendance vouchers are skipped before any row is added.
                                If VoucherType = "Attendance" Then
                                    ' Continue For inside this Try moves straight to the next
                                    ' voucher. The test is case-sensitive, so a type written
                                    ' "attendance" is not skipped.
                                    Continue For
                                End If
                            Catch ex As Exception

                            End Try

                            ' A missing node makes InnerText throw, and what was read before it
                            ' stays: with no VOUCHERNUMBER the number is blank and the flag stays
                            ' "NO". Vouchers flagged "Yes", in any case, are kept and marked in
                            ' the number column.
                            VoucherNum = cd.SelectSingleNode("VOUCHERNUMBER").InnerText
                            IsOptional = cd.SelectSingleNode("ISOPTIONAL").InnerText

                            If LCase(IsOptional) = LCase("Yes") Then
                                ' A number "12" on a voucher whose ISOPTIONAL is "Yes" is shown as
                                ' "(Optional) 12" in every row of that voucher.
                                VoucherNum = "(Optional) " & VoucherNum
                            End If

                        Catch ex As Exception

                        End Try

                        Try

                            ' Date_ starts as "", and an empty DATE is skipped. A DATE shorter than
                            ' eight characters makes Substring throw here and again in the Catch.
                            ' That second exception leaves the voucher loop, and the rest of this
                            ' ledger's vouchers are skipped without a message.
                            If Date_ IsNot Nothing AndAlso Date_ <> "" Then

                                ' CDate only checks the digits under the current culture, and its
                                ' result is overwritten on the next line. Pass or fail, FinalDate
                                ' ends as the same text: DATE "20230415" gives "15 " +
                                ' getMonthName("04") + " 2023".
                                FinalDate = CDate(Date_.Substring(6, 2) + "/" + Date_.Substring(4, 2) + "/" + Date_.Substring(0, 4))
                                FinalDate = Date_.Substring(6, 2) + " " + getMonthName(Date_.Substring(4, 2)) + " " + Date_.Substring(0, 4)

                            End If

                        Catch ex As Exception

                            FinalDate = Date_.Substring(6, 2) + " " + getMonthName(Date_.Substring(4, 2)) + " " + Date_.Substring(0, 4)

                        End Try

                        Try
                            ' The first assignment creates eight unbound columns on the empty
                            ' grid. Later assignments of the same count leave the existing columns
                            ' and their cells as they are.
                            DGV_DisplayExt.Refresh()
                            ' Grid columns by index: 0 date, 1 ledger, 2 voucher type, 3 voucher
                            ' number, 4 amount that had a minus sign, 5 other amount, 6 parent, 7
                            ' primary group.
                            DGV_DisplayExt.ColumnCount = 8
                        Catch ex As Exception

                        End Try

                        ' A voucher's first row is added here and filled by its first entry from
                        ' any of the three entry lists. Every later entry adds its own row
                        ' repeating date, type and number. iCount is shared across the three
                        ' lists, so only one entry ever reuses this row.
                        DGV_DisplayExt.Rows.Add()

                        ' The first row counts as one, so SlNo is at least 1 when the removal test
                        ' at the end of this voucher runs.
                        SlNo = SlNo + 1

                        ' Every cell write in this method targets the grid's last row. FinalDate
                        ' is still Nothing when DATE was empty or missing, which leaves the date
                        ' cell blank.
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = FinalDate
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VoucherType
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VoucherNum

                        ' Entries are read from LEDGERENTRIES.LIST, then ALLLEDGERENTRIES.LIST,
                        ' then the accounting allocations under ALLINVENTORYENTRIES.LIST, each
                        ' entry giving one row.
                        Dim nodes As XmlNodeList = cd.SelectNodes("LEDGERENTRIES.LIST")

                        Dim iCount As Integer = 0

                        For Each childnode As XmlNode In nodes

                            If iCount = 0 Then
                                Dim Ledger_Child As String = ""
                                Dim Amt_Child As String = ""

                                Try
                                    Ledger_Child = childnode.SelectSingleNode("LEDGERNAME").InnerText
                                    ' If LEDGERNAME is found but AMOUNT is missing, the name is
                                    ' kept and Amt_Child stays "". The row then shows the ledger
                                    ' with an empty amount in column 5, and the entry never counts
                                    ' towards keeping the voucher.
                                    Amt_Child = childnode.SelectSingleNode("AMOUNT").InnerText

                                    ' InnerText is entity-decoded, so the match uses Org_Ledger,
                                    ' the name before escaping: "R&amp;D" in the response equals
                                    ' "R&D" here.
                                    If Ledger_Child = Org_Ledger Then
                                        ' Only the presence of "-" matters here. With FSKeepDebits
                                        ' False, "-5000.00" gives True <> False, which is True, so
                                        ' the empty Then branch runs and nothing is added;
                                        ' "5000.00" gives False <> False, so it is added. With
                                        ' FSKeepDebits True the outcomes are swapped. A "0.00"
                                        ' amount counts as having no minus sign.
                                        If Amt_Child.Contains("-") <> FSKeepDebits Then
                                        Else
                                            strArray.Add(Amt_Child)
                                        End If
                                    End If

                                Catch ex As Exception

                                End Try

                                ' The name is written whether or not it matched. The parent and
                                ' group lookup later compares against this decoded name, so every
                                ' counter-ledger row can get its own parent and group as well.
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = Ledger_Child

                                ' Amounts with a minus sign go to column 4 and the rest to column
                                ' 5, both without the sign. When the text holds "=", only the part
                                ' after the first "=" is used, so "x=-₹ 500.00" puts "500.00" in
                                ' column 4. A failed lookup leaves Amt_Child as "", which lands in
                                ' column 5 with an empty ledger name if LEDGERNAME was missing.
                                If Amt_Child.Contains("-") Then
                                    If Amt_Child.Contains("=") Then
                                        ' Split on "=" gives the pieces between signs, so with two
                                        ' "=" signs ArrayNew(1) ends at the second one, and text
                                        ' with nothing after the "=" leaves an empty cell. Any
                                        ' minus or symbol not removed by the exact "-₹ " text is
                                        ' stripped later by the digits-and-dots pass.
                                        Dim ArrayNew As String() = Amt_Child.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = ArrayNew(1).Replace("-₹ ", "")
                                    Else
                                        ' Every minus in the text is removed, not only a leading
                                        ' one: "-5000.00" becomes "5000.00".
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amt_Child.Replace("-", "")
                                    End If

                                Else
                                    If Amt_Child.Contains("=") Then
                                        Dim ArrayNew As String() = Amt_Child.Split("=")
                                        ' The pattern needs a space on both sides of the symbol. A
                                        ' symbol written without the leading space stays here and
                                        ' is removed later by the digits-and-dots pass.
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = ArrayNew(1).Replace(" ₹ ", "")
                                    Else
                                        ' Plain amounts without "=" are copied unchanged, so
                                        ' "5000.00" lands in column 5 as "5000.00".
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amt_Child
                                    End If
                                End If

                            Else

                                Try
                                    ' This branch handles every entry after the voucher's first.
                                    ' It adds a new row and repeats the voucher's date, type and
                                    ' number, so each row of a voucher shows them.
                                    DGV_DisplayExt.Refresh()
                                    DGV_DisplayExt.ColumnCount = 8
                                Catch ex As Exception

                                End Try

                                DGV_DisplayExt.Rows.Add()

                                SlNo = SlNo + 1

                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = FinalDate
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VoucherType
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VoucherNum

                                Dim Ledger_Child As String = ""
                                Dim Amt_Child As String = ""

                                ' This body matches the first-entry branch line for line, and the
                                ' same pair appears in each of the three entry lists, so a change
                                ' to the keep test or the amount handling has to be made in all
                                ' six places.
                                Try
                                    Ledger_Child = childnode.SelectSingleNode("LEDGERNAME").InnerText
                                    Amt_Child = childnode.SelectSingleNode("AMOUNT").InnerText

                                    If Ledger_Child = Org_Ledger Then
                                        If Amt_Child.Contains("-") <> FSKeepDebits Then
                                        Else
                                            strArray.Add(Amt_Child)
                                        End If
                                    End If

                                Catch ex As Exception

                                End Try

                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = Ledger_Child

                                If Amt_Child.Contains("-") Then
                                    If Amt_Child.Contains("=") Then
                                        Dim ArrayNew As String() = Amt_Child.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = ArrayNew(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amt_Child.Replace("-", "")
                                    End If

                                Else
                                    If Amt_Child.Contains("=") Then
                                        Dim ArrayNew As String() = Amt_Child.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = ArrayNew(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amt_Child
                                    End If
                                End If

                            End If

                            ' iCount grows whether or not the entry matched or its lookups failed,
                            ' so the entry after a failed first entry still starts a new row.
                            iCount = iCount + 1

                        Next

                        Try

                            ' A voucher can carry entries in both lists. An entry present in both
                            ' therefore appears as two rows, and either copy can keep the voucher.
                            Dim node_ As XmlNodeList = cd.SelectNodes("ALLLEDGERENTRIES.LIST")

                            For Each childnode As XmlNode In node_

                                If iCount = 0 Then
                                    Dim Ledger_Child As String = ""
                                    Dim Amt_Child As String = ""

                                    Try
                                        Ledger_Child = childnode.SelectSingleNode("LEDGERNAME").InnerText
                                        Amt_Child = childnode.SelectSingleNode("AMOUNT").InnerText

                                        If Ledger_Child = Org_Ledger Then
                                            If Amt_Child.Contains("-") <> FSKeepDebits Then
                                            Else
                                                strArray.Add(Amt_Child)
                                            End If
                                        End If

                                    Catch ex As Exception

                                    End Try

                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = Ledger_Child

                                    If Amt_Child.Contains("-") Then
                                        If Amt_Child.Contains("=") Then
                                            Dim ArrayNew As String() = Amt_Child.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = ArrayNew(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amt_Child.Replace("-", "")
                                        End If

                                    Else
                                        If Amt_Child.Contains("=") Then
                                            Dim ArrayNew As String() = Amt_Child.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = ArrayNew(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amt_Child
                                        End If

                                    End If

                                Else

                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 8
                                    Catch ex As Exception

                                    End Try

                                    DGV_DisplayExt.Rows.Add()

                                    SlNo = SlNo + 1

                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = FinalDate
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VoucherType
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VoucherNum

                                    Dim Ledger_Child As String = ""
                                    Dim Amt_Child As String = ""

                                    Try
                                        Ledger_Child = childnode.SelectSingleNode("LEDGERNAME").InnerText
                                        Amt_Child = childnode.SelectSingleNode("AMOUNT").InnerText

                                        If Ledger_Child = Org_Ledger Then
                                            If Amt_Child.Contains("-") <> FSKeepDebits Then
                                            Else
                                                strArray.Add(Amt_Child)
                                            End If
                                        End If

                                    Catch ex As Exception

                                    End Try

                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = Ledger_Child

                                    If Amt_Child.Contains("-") Then
                                        If Amt_Child.Contains("=") Then
                                            Dim ArrayNew As String() = Amt_Child.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = ArrayNew(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amt_Child.Replace("-", "")
                                        End If

                                    Else
                                        If Amt_Child.Contains("=") Then
                                            Dim ArrayNew As String() = Amt_Child.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = ArrayNew(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amt_Child
                                        End If

                                    End If

                                End If

                                iCount = iCount + 1

                            Next

                        Catch ex As Exception

                        End Try

                        Try

                            ' The path returns the accounting allocations nested under each
                            ' inventory entry. All such allocations of the voucher come back in
                            ' document order, whichever inventory entry they sit under.
                            Dim node_ As XmlNodeList = cd.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")

                            For Each childnode As XmlNode In node_

                                If iCount = 0 Then
                                    Dim Ledger_Child As String = ""
                                    Dim Amt_Child As String = ""

                                    Try
                                        Ledger_Child = childnode.SelectSingleNode("LEDGERNAME").InnerText
                                        Amt_Child = childnode.SelectSingleNode("AMOUNT").InnerText

                                        If Ledger_Child = Org_Ledger Then
                                            If Amt_Child.Contains("-") <> FSKeepDebits Then
                                            Else
                                                strArray.Add(Amt_Child)
                                            End If
                                        End If

                                    Catch ex As Exception

                                    End Try

                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = Ledger_Child

                                    If Amt_Child.Contains("-") Then
                                        If Amt_Child.Contains("=") Then
                                            Dim ArrayNew As String() = Amt_Child.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = ArrayNew(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amt_Child.Replace("-", "")
                                        End If

                                    Else
                                        If Amt_Child.Contains("=") Then
                                            Dim ArrayNew As String() = Amt_Child.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = ArrayNew(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amt_Child
                                        End If

                                    End If

                                Else

                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 8
                                    Catch ex As Exception

                                    End Try

                                    DGV_DisplayExt.Rows.Add()

                                    SlNo = SlNo + 1

                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = FinalDate
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VoucherType
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VoucherNum

                                    Dim Ledger_Child As String = ""
                                    Dim Amt_Child As String = ""

                                    Try
                                        Ledger_Child = childnode.SelectSingleNode("LEDGERNAME").InnerText
                                        Amt_Child = childnode.SelectSingleNode("AMOUNT").InnerText

                                        If Ledger_Child = Org_Ledger Then
                                            If Amt_Child.Contains("-") <> FSKeepDebits Then
                                            Else
                                                strArray.Add(Amt_Child)
                                            End If
                                        End If

                                    Catch ex As Exception

                                    End Try

                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = Ledger_Child

                                    If Amt_Child.Contains("-") Then
                                        If Amt_Child.Contains("=") Then
                                            Dim ArrayNew As String() = Amt_Child.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = ArrayNew(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amt_Child.Replace("-", "")
                                        End If

                                    Else
                                        If Amt_Child.Contains("=") Then
                                            Dim ArrayNew As String() = Amt_Child.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = ArrayNew(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amt_Child
                                        End If

                                    End If

                                End If

                                iCount = iCount + 1

                            Next

                        Catch ex As Exception

                        End Try

                        Try

                            ' A voucher stays only if some entry names the selected ledger, case
                            ' included, with an amount lacking a minus sign (or having one, while
                            ' FSKeepDebits is True). Its rows were appended last, so removing the last SlNo rows removes exactly this
                            ' voucher's rows. That includes the lone row of a voucher with no
                            ' entries.
                            If strArray.Count = 0 Then

                                ' With SlNo 3, this loop removes the last three grid rows, which
                                ' are the three rows this voucher just added.
                                For iLoop = 1 To SlNo
                                    DGV_DisplayExt.Rows.RemoveAt(DGV_DisplayExt.Rows.Count - 1)
                                Next

                            End If

                        Catch ex As Exception

                        End Try

                    Next

                Catch ex As Exception

                End Try

            Next

            ' The lookup runs once, after every ledger has been read, and covers every row in the
            ' grid, including rows from other ledgers' vouchers.
            If Chk_Parent.Checked = True Or Chk_PrimaryGroup.Checked = True Then

                Try

                    ' Dbcon and the table are created before the Try below, so Dbcon is never
                    ' Nothing when Open is reached, even if building a connection string fails.
                    Dim Dbcon As OdbcConnection = New OdbcConnection()
                    Dim PrivilegeTable As DataTable = New DataTable()
                    Try
                        ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN
                        ' follows the host's bitness. If construction fails, Open throws, the
                        ' parent and group columns stay empty and a message says so.
                        If IntPtr.Size = 4 Then
                            ' The two connection strings differ only in the DSN name; the driver,
                            ' server and port text are the same in both.
                            Dbcon = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                        ElseIf IntPtr.Size = 8 Then
                            Dbcon = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                        End If
                    Catch ex As Exception

                    End Try
                    Dim Squery As String = ""
                    ' The three fields come back as columns 0, 1 and 2 in the order listed, and
                    ' the loop below reads them by those indexes.
                    Squery = "Select $Name,$Parent,$_PrimaryGroup from ListofAllLedgers"
                    Dbcon.Open()
                    Dim PrivilegeAdapter As OdbcDataAdapter = New OdbcDataAdapter(Squery, Dbcon)
                    ' Fill is given a connection that is already open, so it leaves it open, and
                    ' the explicit Close on the next line is what closes it.
                    PrivilegeAdapter.Fill(PrivilegeTable)
                    Dbcon.Close()

                    ' The query's columns 0, 1 and 2 are name, parent and primary group. Each
                    ' ledger row is compared with every grid row on column 1, ignoring case. When
                    ' two ledger rows share a name, the later one wins. Work grows with ledgers
                    ' times grid rows.
                    For Each Privilegerow As DataRow In PrivilegeTable.Rows
                        For intx As Integer = 0 To DGV_DisplayExt.RowCount - 1
                            ' Both sides are lower-cased before comparing, so a grid name "cash"
                            ' matches a ledger row "Cash". Grid rows that match no ledger row keep
                            ' their parent and group cells empty.
                            If LCase(Privilegerow(0)) = LCase(DGV_DisplayExt.Rows(intx).Cells(1).Value) Then
                                DGV_DisplayExt.Rows(intx).Cells(6).Value = Privilegerow(1)
                                DGV_DisplayExt.Rows(intx).Cells(7).Value = Privilegerow(2)
                            End If
                        Next
                    Next


                Catch ex As Exception
                    EndProgressBar()
                    ' Unlike the fetch error, this Catch does not leave the method. The sheet is
                    ' still written, with empty parent and group columns.
                    MessageBox.Show("Error in Tally ODBC Connection: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Try

            End If

            Try

                ' Both amount columns are cut down to digits and dots, so commas, currency signs
                ' and letters go: "₹ 1,25,000.00 Dr" becomes "125000.00". The values stay text.
                For Ledg_Rows As Integer = 0 To DGV_DisplayExt.Rows.Count - 1

                    ' The test is on Nothing only, so a cell holding an empty string still enters
                    ' this block.
                    If Not DGV_DisplayExt.Rows(Ledg_Rows).Cells(4).Value Is Nothing Then

                        DGV_DisplayExt.Rows(Ledg_Rows).Cells(4).Value = DGV_DisplayExt.Rows(Ledg_Rows).Cells(4).Value.ToString.Replace("-", "")

                        Dim strLedgName As String = DGV_DisplayExt.Rows(Ledg_Rows).Cells(4).Value

                        ' In VB an empty string compares equal to Nothing, so an empty amount
                        ' skips the character loop and is written back unchanged.
                        If strLedgName <> Nothing Then

                            ' For Each walks the string as it stood at the start, so reassigning
                            ' strLedgName inside the loop does not change what is visited. Replace
                            ' removes every copy of the character at once.
                            For Each c As Char In strLedgName

                                Select Case c

                                    Case "0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c, "."c

                                    Case Else

                                        ' Each character that is not a digit or a dot is removed
                                        ' everywhere it occurs. Every dot is kept wherever it
                                        ' stands, so "1,000.00 Dr" becomes "1000.00", while a dot
                                        ' inside other text also survives.
                                        strLedgName = strLedgName.Replace(c, String.Empty)

                                End Select

                            Next

                        End If

                        ' The cleaned amount goes back into the grid as a string; nothing here
                        ' turns it into a number.
                        DGV_DisplayExt.Rows(Ledg_Rows).Cells(4).Value = strLedgName

                    End If

                    If Not DGV_DisplayExt.Rows(Ledg_Rows).Cells(5).Value Is Nothing Then

                        ' Column 5 gets no separate minus removal first, but the character loop
                        ' below strips any "-" as well.
                        Dim strLedgName As String = DGV_DisplayExt.Rows(Ledg_Rows).Cells(5).Value

                        If strLedgName <> Nothing Then

                            For Each c As Char In strLedgName

                                Select Case c

                                    Case "0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c, "."c

                                    Case Else

                                        strLedgName = strLedgName.Replace(c, String.Empty)

                                End Select

                            Next

                        End If

                        DGV_DisplayExt.Rows(Ledg_Rows).Cells(5).Value = strLedgName

                    End If

                Next

            Catch ex As Exception

            End Try

            ' The alignment applies only to the grid on the form. The sheet gets its own alignment
            ' later, since only text reaches Excel through the clipboard.
            DGV_DisplayExt.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            DGV_DisplayExt.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            ' With no rows, the new sheet gets only a bold "No Records Found", and the method
            ' returns before the formatting steps below.
            If DGV_DisplayExt.RowCount = 0 Then

                EndProgressBar()

                Dim NewSheet As Object

                ' Given only the After argument, Add places the new sheet right after the active
                ' one and makes it active. Every later step relies on ActiveSheet being this
                ' sheet.
                NewSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                Dim GFName0 As String

                GFName0 = gFName

                Try

                    ' Excel rejects duplicate sheet names and names over 31 characters. Such
                    ' failures are ignored and the sheet keeps its default name.
                    SheetFileName = ListOfSheetNames(GFName0)
                    ' The Catch also hides a failure inside ListOfSheetNames itself. SheetFileName
                    ' then keeps its earlier value, and the rename is not attempted.
                    Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName

                Catch
                End Try


                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' Plain text given to FormulaR1C1 is stored as a constant, not as a formula.
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                Globals.ThisAddIn.Application.Selection.Font.Bold = True
                ' AutoFit widens column A to fit the message.
                Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()

                Exit Sub

            End If

            ' Tr_Bal is a form-level field that this method never reads. It is set only on the
            ' path that goes on to write rows.
            Tr_Bal = "No"

            Dim NewSheet_Narr As Object

            ' From here on every step works on ActiveSheet, so anything that activated another
            ' sheet in between would send the output there.
            NewSheet_Narr = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

            Dim GFName1 As String

            GFName1 = gFName

            Try

                SheetFileName = ListOfSheetNames(GFName1)
                Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName

            Catch
            End Try


            Try
                ' Delimiters is called just before the paste, and any failure in it is ignored, so
                ' the paste still goes ahead.
                Delimiters()
            Catch ex As Exception

            End Try

            ' Row 1 takes the grid's header texts, one cell per grid column.
            For iY As Integer = 0 To DGV_DisplayExt.Columns.Count - 1
                ' Assigning to cells(...) sets the cell's value through the late-bound default
                ' property. The grid has eight columns here, so the header texts fill A1 to H1.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, iY + 1) = DGV_DisplayExt.Columns.Item(iY).HeaderText.ToString()
            Next

            Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            ' Missing.Value passed as the second Range argument counts as omitted, so the range
            ' below is just cell A1.
            Dim misValue As Object = System.Reflection.Missing.Value

            With xlWorkSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True

                ' Headers are already in row 1, so the copy leaves them out and is pasted from A2
                ' as tab-separated text. This replaces whatever was on the clipboard.
                DGV_DisplayExt.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_DisplayExt.SelectAll()
                ' GetClipboardContent returns the selected cells as text, one line per row and a
                ' tab between cells, with each cell as it is displayed.
                Dim result As String = TryCast(DGV_DisplayExt.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(result, TextDataFormat.UnicodeText)

                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                ' Excel splits the pasted text at tabs into columns and at line breaks into rows.
                ' Text that Excel reads as a number is stored as a number, which the Comma style
                ' below then formats.
                Globals.ThisAddIn.Application.ActiveSheet.Paste()
            End With

            ' xlWorkSheet is not used again after this; every later step reaches the sheet through
            ' ActiveSheet.
            releaseObject1(xlWorkSheet)

            ' ColorIndex chooses the tab colour from the workbook's palette by index.
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            ' UsedRange now spans the header and every pasted row, so the whole table is
            ' top-aligned and left-aligned before the per-column settings below override some
            ' columns.
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop

            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

            ' FreezePanes freezes the rows above the selected cell, so selecting row 2 keeps the
            ' header row in view.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()

            ' FreezePanes acts on the active window, so the frozen header applies to the sheet
            ' being built only while it stays active.
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            ' The header row is centred after the whole table was set to left alignment, so row 1
            ' alone differs.
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

            ' AutoFit runs again after the header was made bold, since bold text can need wider
            ' columns.
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            ' Columns wider than 80 are capped at 80 and set to wrap, so long names take more
            ' lines instead of width.
            For iColCount As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1

                ' Row 1 has headers up to H, so UsedRange spans all eight columns even when the
                ' parent and group columns are empty.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, iColCount + 1).entirecolumn.select()

                ' ColumnWidth is measured in characters of the standard font, so 80 is a character
                ' count, not pixels.
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, iColCount + 1).entirecolumn.WrapText = True
                End If


                Globals.ThisAddIn.Application.ActiveSheet.cells(1, iColCount + 1).select()

            Next

            Try

                ' Column A, set left above, is set right here. D, E and F are set right and G and
                ' H left. Letters count all eight columns, before G or H may be deleted below.
                ' Application.Cells refers to the active sheet.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()

                ' Selecting A2's entire column makes the whole of column A, header included,
                ' right-aligned, overriding the left alignment set above.
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 7).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.Cells(1, 8).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.Cells(1, 1).Select()

            Catch ex As Exception

            End Try

            Try

                ' E and F hold grid columns 4 and 5, the two amount columns.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select()
                ' The Comma style shows numbers with thousands separators and two decimals. Cells
                ' that still hold text are left looking as they are.
                Globals.ThisAddIn.Application.Selection.Style = "Comma"

            Catch ex As Exception

            End Try

            Try
                ' Column H is deleted before column G on purpose. Deleting G first would move the
                ' group column into G, and the H delete would then miss it.
                If Chk_PrimaryGroup.Checked = False Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("H:H").Delete()
                End If
            Catch ex As Exception

            End Try

            Try
                If Chk_Parent.Checked = False Then
                    ' When the primary group column was already removed and this one is too, the
                    ' sheet ends at column F. When only this one goes, the group column moves from
                    ' H into G.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("G:G").Delete()
                End If
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            EndProgressBar()

            Try

                ' The fallback file is removed only when this point is reached; earlier exits
                ' leave it on disk.
                If System.IO.File.Exists(pfFolderPath + "\WINCER\T_CAAT\test_Db.XML") = True Then
                    ' Only the fallback file at this fixed path is removed; it is checked for
                    ' first so a run that never needed the fallback deletes nothing.
                    System.IO.File.Delete(pfFolderPath + "\WINCER\T_CAAT\test_Db.XML")
                End If

            Catch ex As Exception

            End Try

            FreezeHeaderRow()

            Try

                ' EmpCol and HormoniseColName share one Try, so a failure in EmpCol also skips
                ' HormoniseColName.
                EmpCol()

                HormoniseColName()

            Catch ex As Exception

            End Try

            ' Without arguments AutoFilter toggles filtering on the region around A1. The new
            ' sheet has none yet, so this turns it on.
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

            Globals.ThisAddIn.Application.Selection.AutoFilter()

        Catch ex As Exception
            EndProgressBar()
            ' Any exception not handled by an inner Catch, for example from the sheet steps, ends
            ' here. The sheet is then left as far as it got.
            MessageBox.Show("Error: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

        ' This runs after both normal completion and the outer Catch, but not after the early Exit
        ' Sub paths, which end the progress bar themselves.
        EndProgressBar()

    End Sub

    ' True only while ListOfLedgersDetails4VouchersFSAdditionDuringYear runs.
    Dim FSKeepDebits As Boolean = False

    ''' <summary>
    ''' The vouchers that add to each checked fixed-asset ledger: the sold-during-year listing,
    ''' keeping the vouchers in which the ledger's amount has a minus sign (a debit) instead.
    ''' </summary>
    Private Sub ListOfLedgersDetails4VouchersFSAdditionDuringYear()
        FSKeepDebits = True
        ' Finally clears the flag even if the listing throws, so a later run of the
        ' sold-during-year listing on its own keeps amounts without a minus sign again.
        Try
            ListOfLedgersDetails4VouchersFSSoldDuringYear()
        Finally
            FSKeepDebits = False
        End Try
    End Sub
End Class
