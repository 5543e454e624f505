' For every ledger in Ary_SundryDebtorsLedgers, builds an XML export request, takes the reply from
' Response_TallyRequest, keeps vouchers whose type reads Journal, and writes one worksheet into
' the active Excel workbook for each ledger that yields rows. The ledger name is escaped for XML
' before the request. The reply has its question marks and replacement characters rewritten from
' the first escaped accent found in that name. Rows are built in DGV_DisplayExt, one per ledger
' entry of each voucher, then cleaned, pasted into the new sheet through the clipboard and
' formatted. The form fields Ledger and RequestXML carry state from step to step, and the grid is
' emptied for each ledger, so the steps depend on running in this order. A request failure ends
' the run at once, while a voucher-reading failure is reported and the rows read so far are still
' written.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Xml
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports WINCER_GRD

Partial Public Class Frm_LedgerScrutiny_3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes no arguments. Its inputs are the form's ledger list, the two source radio buttons, the
    ''' two date pickers and pfFolderPath. Its output is new worksheets in the active workbook
    ''' rather than a return value.
    ''' </summary>
    Private Sub SundryDebtorsWithJournal_SepWSLogic()
        ' Screen updating and alert prompts are turned off before any Excel work, so the many
        ' Select, paste and format calls below neither redraw the screen nor stop at confirmation
        ' dialogs.
        Globals.ThisAddIn.Application.ScreenUpdating = False

        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' The grid is unbound before Rows.Clear, because a DataGridView throws when its rows are
        ' cleared while it is data-bound. All rows are then added by hand below.
        DGV_DisplayExt.DataSource = Nothing
        DGV_DisplayExt.Rows.Clear()

        Try
            StartProgressBar1()
            Dim responseData As String = Nothing
            ' RequestXML is a form field and is reset only here, before the loop. Each ledger
            ' overwrites it in whichever request branch is chosen below.
            RequestXML = Nothing

            ' Ledger is a form field, not a local. For each pass it holds the escaped name through
            ' the request, the reply repair, the progress text, the error messages and the sheet
            ' name.
            For Each variable In Ary_SundryDebtorsLedgers
                Ledger = variable.ToString()

                ' Each check below runs in turn, so every listed character found is replaced.
                If Ledger.Contains("&") Then
                    ' The ampersand is escaped before any accent, because every accent replacement
                    ' below inserts text that starts with "&". If this step ran later, "&#194;"
                    ' would turn into "&amp;#194;".
                    Try
                        ' The name is pasted into an XML request, and a bare "&" would make that
                        ' request malformed. For example, "R&D Traders" becomes "R&amp;D Traders".
                        Ledger = Ledger.Replace("&", "&amp;")
                    Catch ex As Exception

                    End Try
                End If
                ' Double quotes are dropped outright, because the name is placed between literal
                ' quote marks inside CHILDOF in the request. A name such as A "B" Co goes out as A
                ' B Co.
                If Ledger.Contains("""") Then
                    Try
                        Ledger = Ledger.Replace("""", "")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Â") Then
                    ' Each accented letter becomes a decimal numeric character reference of its
                    ' code point. For example, "Â" is U+00C2, which is 194, so it becomes
                    ' "&#194;".
                    Try
                        Ledger = Ledger.Replace("Â", "&#194;")
                    Catch ex As Exception

                    End Try
                End If
                ' Ĉ, Ĝ, Ĥ, Ĵ, Ŝ, Ŵ and Ŷ lie above 255, so their references carry three-digit
                ' numbers. For example, Ĉ is U+0108, which is 264.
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
                ' Ẑ is U+1E90, which is 7824, so it is the only capital in this list with a
                ' four-digit reference. The lowercase ẑ below is 7825.
                If Ledger.Contains("Ẑ") Then
                    Try
                        Ledger = Ledger.Replace("Ẑ", "&#7824;")
                    Catch ex As Exception

                    End Try
                End If
                ' The lowercase list follows the same rule. Latin-1 letters sit 32 above their
                ' capitals, so Â at 194 pairs with â at 226. The Latin Extended letters sit 1
                ' above theirs, so Ĉ at 264 pairs with ĉ at 265.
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

                    ' Both requests ask for a collection of type VOUCHERS:LEDGER whose CHILDOF is
                    ' the escaped ledger name in literal quotes. They fetch the date, party name,
                    ' ledger entries, narration, instrument number, reference and entered-by
                    ' fields. Gateway mode sends no SVFROMDATE or SVTODATE.
                    If Rb_TallyGateway.Checked = True Then
                        RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>Vouchers of Party</ID></HEADER><BODY><DESC><STATICVARIABLES><EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No""><TYPE>VOUCHERS:LEDGER</TYPE><CHILDOF>""" & Ledger & """</CHILDOF><FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"

                    ElseIf Rb_Custom.Checked = True Then
                        ' Custom mode adds both date variables from the two pickers. Day, Month
                        ' and Year are joined without padding, so day 5 of month 4 is written as
                        ' 5/4/ followed by the four-digit year, wrapped in literal quotes inside
                        ' the element.
                        RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>Vouchers of Party</ID></HEADER><BODY><DESC><STATICVARIABLES><EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=""Date"">""" & Dtp_StartDate_Ext.Value.Day & "/" & Dtp_StartDate_Ext.Value.Month & "/" & Dtp_StartDate_Ext.Value.Year & """</SVFROMDATE><SVTODATE TYPE=""Date"">""" & Dtp_EndDate_Ext.Value.Day & "/" & Dtp_EndDate_Ext.Value.Month & "/" & Dtp_EndDate_Ext.Value.Year & """</SVTODATE></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No""><TYPE>VOUCHERS:LEDGER</TYPE><CHILDOF>""" & Ledger & """</CHILDOF><FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"

                    End If
                    ' If neither radio button is checked, RequestXML keeps its earlier value. That
                    ' is Nothing on the first ledger, or the previous ledger's request after that.
                    responseData = Nothing
                    ' Response_TallyRequest is called with no arguments. RequestXML, set just
                    ' above, is the only request state this method prepares before the call.
                    responseData = Response_TallyRequest()
                    Try
                        If Ledger.Contains("&#194;") Then

                            Try
                                responseData = responseData.Replace("?", "Â")
                            Catch ex As Exception

                            End Try
                            Try
                                responseData = responseData.Replace("�", "Â")
                            Catch ex As Exception

                            End Try

                        ElseIf Ledger.Contains("&#264;") Then

                            Try
                                responseData = responseData.Replace("?", "Ĉ")
                            Catch ex As Exception

                            End Try
                            Try
                                responseData = responseData.Replace("�", "Ĉ")
                            Catch ex As Exception

                            End Try

                        ElseIf Ledger.Contains("&#202;") Then

                            Try
                                responseData = responseData.Replace("?", "Ê")
                            Catch ex As Exception

                            End Try
                            Try
                                responseData = responseData.Replace("�", "Ê")
                            Catch ex As Exception

                            End Try


                        ElseIf Ledger.Contains("&#284;") Then

                            Try
                                responseData = responseData.Replace("?", "Ĝ")
                            Catch ex As Exception

                            End Try
                            Try
                                responseData = responseData.Replace("�", "Ĝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#292;") Then
                            Try
                                responseData = responseData.Replace("?", "Ĥ")
                            Catch ex As Exception

                            End Try
                            Try
                                responseData = responseData.Replace("�", "Ĥ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#206;") Then
                            Try
                                responseData = responseData.Replace("?", "Î")
                            Catch ex As Exception

                            End Try
                            Try
                                responseData = responseData.Replace("�", "Î")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#308;") Then
                            Try
                                responseData = responseData.Replace("?", "Ĵ")
                            Catch ex As Exception

                            End Try
                            Try
                                responseData = responseData.Replace("�", "Ĵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#212;") Then
                            Try
                                responseData = responseData.Replace("?", "Ô")
                            Catch ex As Exception

                            End Try
                            Try
                                responseData = responseData.Replace("�", "Ô")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#348;") Then
                            Try
                                responseData = responseData.Replace("?", "Ŝ")
                            Catch ex As Exception

                            End Try
                            Try
                                responseData = responseData.Replace("�", "Ŝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#219;") Then
                            Try
                                responseData = responseData.Replace("?", "Û")
                            Catch ex As Exception

                            End Try
                            Try
                                responseData = responseData.Replace("�", "Û")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#372;") Then
                            Try
                                responseData = responseData.Replace("?", "Ŵ")
                            Catch ex As Exception

                            End Try
                            Try
                                responseData = responseData.Replace("�", "Ŵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#374;") Then
                            Try
                                responseData = responseData.Replace("?", "Ŷ")
                            Catch ex As Exception

                            End Try
                            Try
                                responseData = responseData.Replace("�", "Ŷ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#7824;") Then
                            Try
                                responseData = responseData.Replace("?", "Ẑ")
                            Catch ex As Exception

                            End Try
                            Try
                                responseData = responseData.Replace("�", "Ẑ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#226;") Then
                            ' The lowercase branches are reached only when no capital reference
                            ' was found, because every capital test comes earlier in the chain.
                            Try
                                responseData = responseData.Replace("?", "â")
                            Catch ex As Exception

                            End Try
                            Try
                                responseData = responseData.Replace("�", "â")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#265;") Then
                            Try
                                responseData = responseData.Replace("?", "ĉ")
                            Catch ex As Exception

                            End Try
                            Try
                                responseData = responseData.Replace("�", "ĉ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#234;") Then
                            Try
                                responseData = responseData.Replace("?", "ê")
                            Catch ex As Exception

                            End Try
                            Try
                                responseData = responseData.Replace("�", "ê")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#285;") Then
                            Try
                                responseData = responseData.Replace("?", "ĝ")
                            Catch ex As Exception

                            End Try
                            Try
                                responseData = responseData.Replace("�", "ĝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#293;") Then
                            Try
                                responseData = responseData.Replace("?", "ĥ")
                            Catch ex As Exception

                            End Try
                            Try
                                responseData = responseData.Replace("�", "ĥ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#238;") Then
                            Try
                                responseData = responseData.Replace("?", "î")
                            Catch ex As Exception

                            End Try
                            Try
                                responseData = responseData.Replace("�", "î")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#309;") Then
                            Try
                                responseData = responseData.Replace("?", "ĵ")
                            Catch ex As Exception

                            End Try
                            Try
                                responseData = responseData.Replace("�", "ĵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#244;") Then
                            Try
                                responseData = responseData.Replace("?", "ô")
                            Catch ex As Exception

                            End Try
                            Try
                                responseData = responseData.Replace("�", "ô")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#349;") Then
                            Try
                                responseData = responseData.Replace("?", "ŝ")
                            Catch ex As Exception

                            End Try
                            Try
                                responseData = responseData.Replace("�", "ŝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#251;") Then
                            Try
                                responseData = responseData.Replace("?", "û")
                            Catch ex As Exception

                            End Try
                            Try
                                responseData = responseData.Replace("�", "û")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#373;") Then
                            Try
                                responseData = responseData.Replace("?", "ŵ")
                            Catch ex As Exception

                            End Try
                            Try
                                responseData = responseData.Replace("�", "ŵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#375;") Then
                            Try
                                responseData = responseData.Replace("?", "ŷ")
                            Catch ex As Exception

                            End Try
                            Try
                                responseData = responseData.Replace("�", "ŷ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#7825;") Then
                            Try
                                responseData = responseData.Replace("?", "ẑ")
                            Catch ex As Exception

                            End Try
                            Try
                                responseData = responseData.Replace("�", "ẑ")
                            Catch ex As Exception

                            End Try
                        Else
                            responseData = responseData.Replace("?", "")
                        End If
                    Catch ex As Exception

                    End Try
                    Try
                        ' Nothing is passed to HttpReplace and nothing is taken from it here. Any
                        ' error it raises is ignored, and it is called once more after this Try
                        ' block.
                        HttpReplace()
                    Catch ex As Exception

                    End Try
                Catch ex As Exception
                    ' A failure while building the request or calling Response_TallyRequest ends
                    ' the whole method here, so later ledgers are never requested. Sheets already
                    ' made for earlier ledgers stay in the workbook.
                    EndProgressBar()
                    MessageBox.Show("Error in Tally Connection: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
                EndProgressBar()
                ' The progress text shows Ledger in its escaped form, for example with "&amp;".
                WINCER_PF.processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")

                ' With VB string comparison, an empty response also equals Nothing. Either one
                ' skips this ledger and the run moves on to the next. A Nothing response
                ' reaches this point because the Replace calls above throw into their empty
                ' catches.
                If responseData = Nothing Then
                    EndProgressBar()
                    Continue For
                End If

                Try
                    Dim input As String = responseData
                    ' Encoded line breaks and &quot; are removed before parsing, so narrations
                    ' lose their line breaks and quotes. For example, "A&#13;&#10;B" becomes "AB".
                    Dim pattern As String = "&#13;&#10;|&#10;|&#13;|&quot;"
                    Dim replacement As String = ""
                    ' Listing the CRLF pair first matters only if the replacement becomes
                    ' non-empty. In that case "&#13;&#10;" yields one replacement rather than two.
                    Dim rgx As Regex = New Regex(pattern, RegexOptions.Compiled)
                    Dim result As String = rgx.Replace(input, replacement)
                    responseData = result
                Catch ex As Exception

                End Try
                Try
                    ' Character 5 is not allowed in XML 1.0 text, so it becomes a space before
                    ' XmlDocument.Load. Left in, it would make the load throw and send the reply
                    ' down the file fallback path.
                    responseData = responseData.Replace(Chr(5), " ")
                Catch ev As Exception

                End Try

                ' The grid is emptied for each ledger, so every sheet made below holds only the
                ' current ledger's vouchers.
                DGV_DisplayExt.Rows.Clear()

                Try
                    responseData = responseData.Replace(Chr(5), " ")
                Catch ev As Exception

                End Try


                Try
                    Dim XMLDoc As New XmlDocument()
                    Try
                        ' The reply is first parsed straight from memory. If that throws, the
                        ' reply is handed to GetNewXMLFile and the document is loaded from
                        ' test_Db.XML under pfFolderPath instead. If that load also throws, the
                        ' error goes to the catch that reports this ledger.
                        XMLDoc.Load(New StringReader(responseData))
                    Catch ex As Exception
                        GetNewXMLFile(responseData)
                        XMLDoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                    End Try

                    Dim totalxpath As String = "/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER"
                    ' The path is absolute from the root, so vouchers are found only at
                    ' ENVELOPE/BODY/DATA/COLLECTION/VOUCHER. A reply shaped any other way yields
                    ' an empty list and no rows.
                    Dim Voucherlist As XmlNodeList = XMLDoc.DocumentElement.SelectNodes(totalxpath)
                    For Each Vnode As XmlNode In Voucherlist
                        Dim LDate As String = ""
                        Dim Vtype As String = ""
                        Dim Vnumber As String = ""
                        Dim formattedDate As String = Nothing
                        ' DATE, VOUCHERTYPENAME and VOUCHERNUMBER are read in that order inside
                        ' one Try. A missing node makes SelectSingleNode return Nothing, and
                        ' InnerText then throws and ends the reads. If DATE or the type is
                        ' missing, the type test is never reached, so the voucher is kept with an
                        ' empty type and number.
                        Try
                            LDate = Vnode.SelectSingleNode("DATE").InnerText
                            Vtype = Vnode.SelectSingleNode("VOUCHERTYPENAME").InnerText
                            Try
                                ' Continue For moves on to the next voucher, because the innermost
                                ' For here is the voucher loop. Any type other than Journal, such
                                ' as Sales, is dropped.
                                If Vtype <> "Journal" Then
                                    Continue For
                                End If
                            Catch ex As Exception

                            End Try

                            Vnumber = Vnode.SelectSingleNode("VOUCHERNUMBER").InnerText
                        Catch ex As Exception
                        End Try
                        Try

                            ' LDate is read as eight characters: year, then month, then day.
                            ' Characters 7-8 give the day, 5-6 the month and 1-4 the year. The
                            ' CDate result is overwritten on the next line, so the stored text is
                            ' the day, getMonthName of the month digits, and the year, separated
                            ' by spaces. An empty LDate leaves formattedDate as Nothing and column
                            ' 0 blank.
                            If LDate IsNot Nothing AndAlso LDate <> "" Then
                                formattedDate = CDate(LDate.Substring(6, 2) & "/" & LDate.Substring(4, 2) & "/" & LDate.Substring(0, 4))
                                formattedDate = LDate.Substring(6, 2) & " " & getMonthName(LDate.Substring(4, 2)) & " " & LDate.Substring(0, 4)
                            End If

                        Catch ex As Exception
                            ' When CDate rejects the text, the same string is built here. If LDate
                            ' is shorter than eight characters, Substring throws again from this
                            ' catch, and the ledger's remaining vouchers are abandoned for the
                            ' error message below.
                            formattedDate = LDate.Substring(6, 2) & " " & getMonthName(LDate.Substring(4, 2)) & " " & LDate.Substring(0, 4)
                        End Try
                        Try

                            DGV_DisplayExt.Refresh()
                            ' Setting ColumnCount to 6 gives the grid its layout: 0 date, 1 ledger
                            ' name, 2 voucher type, 3 voucher number, 4 amounts containing "-",
                            ' and 5 all other amounts.
                            DGV_DisplayExt.ColumnCount = 6
                        Catch ex As Exception
                        End Try
                        ' One row is added per voucher up front. The first entry found in any of
                        ' the three entry lists fills it, and every later entry adds its own row
                        ' that repeats the date, type and number.
                        DGV_DisplayExt.Rows.Add()
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = formattedDate
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = Vtype
                        ' Date, type and number are written before any entry is read, so a voucher
                        ' keeps them even when every entry lookup fails.
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = Vnumber

                        Dim ledlist As XmlNodeList = Vnode.SelectNodes("LEDGERENTRIES.LIST")
                        ' i counts entries across all three lists and is not reset between them. A
                        ' voucher with no LEDGERENTRIES.LIST nodes and three ALLLEDGERENTRIES.LIST
                        ' nodes fills the pre-added row once and adds two more, giving three rows.
                        ' A voucher with no entries in any list keeps one row with an empty name
                        ' and empty amounts.
                        Dim i As Integer = 0

                        For Each ldnode As XmlNode In ledlist

                            If i = 0 Then
                                Dim ledname As String = ""
                                Dim amtt As String = ""
                                ' A missing LEDGERNAME or AMOUNT throws and leaves the value after
                                ' it empty. An empty amount then lands in column 5 as an empty
                                ' string.
                                Try
                                    ledname = ldnode.SelectSingleNode("LEDGERNAME").InnerText
                                    amtt = ldnode.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try

                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = ledname

                                ' Routing depends on whether "-" appears anywhere in the text.
                                ' "-1500.00" goes to column 4 as "1500.00", while "1500.00" goes
                                ' to column 5 unchanged.
                                If amtt.Contains("-") Then       ' Da
                                    If amtt.Contains("=") Then
                                        ' For an amount containing "=", only the second piece of
                                        ' the split is kept. For "X = -₹ 800.00" that piece is "
                                        ' -₹ 800.00", and removing "-₹ " leaves " 800.00". The
                                        ' leading space is stripped later by the digit filter.
                                        Dim values As String() = amtt.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = values(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = amtt.Replace("-", "")
                                    End If
                                Else
                                    If amtt.Contains("=") Then
                                        Dim values As String() = amtt.Split("=")
                                        ' The credit side removes " ₹ " with a space on each side,
                                        ' so "X = ₹ 800.00" yields "800.00".
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = values(1).Replace(" ₹ ", "")      ' Cr
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = amtt
                                    End If
                                End If
                            Else

                                Try
                                    DGV_DisplayExt.Refresh()
                                    DGV_DisplayExt.ColumnCount = 6
                                Catch ex As Exception
                                End Try
                                ' Every entry after the first gets a fresh row. From here the
                                ' handling matches the first-entry branch, applied to the new row.
                                DGV_DisplayExt.Rows.Add()
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = formattedDate
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = Vtype
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = Vnumber

                                Dim ledname As String = ""
                                Dim amtt As String = ""
                                Try
                                    ledname = ldnode.SelectSingleNode("LEDGERNAME").InnerText
                                    amtt = ldnode.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try

                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = ledname

                                If amtt.Contains("-") Then       ' Da
                                    If amtt.Contains("=") Then
                                        Dim values As String() = amtt.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = values(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = amtt.Replace("-", "")
                                    End If
                                Else
                                    If amtt.Contains("=") Then
                                        Dim values As String() = amtt.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = values(1).Replace(" ₹ ", "")      ' Cr
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = amtt
                                    End If

                                End If
                            End If
                            i += 1
                        Next

                        ' ALLLEDGERENTRIES.LIST entries are routed by the same rules and continue
                        ' the same count i. An error inside this list ends only this list for the
                        ' voucher, and the rows already added are kept.
                        Try
                            Dim alledglist As XmlNodeList = Vnode.SelectNodes("ALLLEDGERENTRIES.LIST")

                            For Each allldnode As XmlNode In alledglist

                                If i = 0 Then
                                    Dim ledname As String = ""
                                    Dim amtt As String = ""
                                    Try
                                        ledname = allldnode.SelectSingleNode("LEDGERNAME").InnerText
                                        amtt = allldnode.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try

                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = ledname

                                    If amtt.Contains("-") Then       ' Da
                                        If amtt.Contains("=") Then
                                            Dim values As String() = amtt.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = values(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = amtt.Replace("-", "")
                                        End If
                                    Else
                                        If amtt.Contains("=") Then
                                            Dim values As String() = amtt.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = values(1).Replace(" ₹ ", "")      ' Cr
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = amtt
                                        End If
                                    End If
                                Else

                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 6
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows.Add()
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = formattedDate
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = Vtype
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = Vnumber

                                    Dim ledname As String = ""
                                    Dim amtt As String = ""
                                    Try
                                        ledname = allldnode.SelectSingleNode("LEDGERNAME").InnerText
                                        amtt = allldnode.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try

                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = ledname

                                    If amtt.Contains("-") Then       ' Da
                                        If amtt.Contains("=") Then
                                            Dim values As String() = amtt.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = values(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = amtt.Replace("-", "")
                                        End If
                                    Else
                                        If amtt.Contains("=") Then
                                            Dim values As String() = amtt.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = values(1).Replace(" ₹ ", "")      ' Cr
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = amtt
                                        End If
                                    End If
                                End If
                                i += 1
                            Next
                        Catch ex As Exception
                        End Try

                        Try
                            ' Ledger lines nested under
                            ' ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST are added last,
                            ' with the same rules and the same running count i.
                            Dim inv_alledglist As XmlNodeList = Vnode.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")

                            For Each inv_allldnode As XmlNode In inv_alledglist

                                If i = 0 Then
                                    Dim ledname As String = ""
                                    Dim amtt As String = ""
                                    Try
                                        ledname = inv_allldnode.SelectSingleNode("LEDGERNAME").InnerText
                                        amtt = inv_allldnode.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try

                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = ledname

                                    If amtt.Contains("-") Then       ' Da
                                        If amtt.Contains("=") Then
                                            Dim values As String() = amtt.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = values(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = amtt.Replace("-", "")
                                        End If
                                    Else
                                        If amtt.Contains("=") Then
                                            Dim values As String() = amtt.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = values(1).Replace(" ₹ ", "")      ' Cr
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = amtt
                                        End If
                                    End If
                                Else

                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 6
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows.Add()
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = formattedDate
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = Vtype
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = Vnumber

                                    Dim ledname As String = ""
                                    Dim amtt As String = ""
                                    Try
                                        ledname = inv_allldnode.SelectSingleNode("LEDGERNAME").InnerText
                                        amtt = inv_allldnode.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try

                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = ledname

                                    If amtt.Contains("-") Then       ' Da
                                        If amtt.Contains("=") Then
                                            Dim values As String() = amtt.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = values(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = amtt.Replace("-", "")
                                        End If
                                    Else
                                        If amtt.Contains("=") Then
                                            Dim values As String() = amtt.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = values(1).Replace(" ₹ ", "")      ' Cr
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = amtt
                                        End If

                                    End If
                                End If
                                i += 1
                            Next

                        Catch ex As Exception

                        End Try

                    Next
                Catch ex As Exception
                    ' Any error while parsing the reply or adding rows stops reading this ledger's
                    ' remaining vouchers. The rows already in the grid are still written to a
                    ' sheet below.
                    MessageBox.Show("Could not read all transactions of " & Ledger & ": " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Try

                Try
                    Dim j As Integer = 0

                    ' Every grid row is cleaned once, after all vouchers are read, so amounts from
                    ' all three entry lists pass through the same filter.
                    Dim endRow As Integer = DGV_DisplayExt.Rows.Count - 1

                    For j = 0 To endRow

                        If DGV_DisplayExt.Rows(j).Cells(4).Value IsNot Nothing Then
                            ' Column 4 first loses its "-" signs. Then every character other than
                            ' 0-9 and "." is removed, so " 800.00" becomes "800.00" and "1,500.00"
                            ' becomes "1500.00".
                            DGV_DisplayExt.Rows(j).Cells(4).Value = DGV_DisplayExt.Rows(j).Cells(4).Value.ToString().Replace("-", "")
                            Dim inputAmt As String = DGV_DisplayExt.Rows(j).Cells(4).Value

                            ' An empty string equals Nothing under VB comparison, so empty cells
                            ' skip the filter and are written back unchanged.
                            If inputAmt <> Nothing Then
                                ' The loop walks the original string while inputAmt is reassigned.
                                ' Each Replace removes every copy of a character at once, so a
                                ' repeated character is handled on its first visit.
                                For Each character As Char In inputAmt

                                    Select Case character
                                        Case "0"c To "9"c, "."c
                                            ' character is 0 through 9 or decimal; do nothing.
                                        Case Else
                                            ' character is not 0 through 9; remove character.
                                            inputAmt = inputAmt.Replace(character, String.Empty)
                                    End Select
                                Next

                            End If

                            DGV_DisplayExt.Rows(j).Cells(4).Value = inputAmt
                        End If
                        ' Column 5 goes through the same digit filter without the separate "-"
                        ' step. Any "-" would be removed by the filter anyway.
                        If DGV_DisplayExt.Rows(j).Cells(5).Value IsNot Nothing Then
                            Dim closingAmt As String = DGV_DisplayExt.Rows(j).Cells(5).Value

                            If closingAmt <> Nothing Then
                                For Each character As Char In closingAmt

                                    Select Case character
                                        Case "0"c To "9"c, "."c
                                            ' character is 0 through 9 or decimal; do nothing.
                                        Case Else
                                            ' character is not 0 through 9; remove character.
                                            closingAmt = closingAmt.Replace(character, String.Empty)
                                    End Select
                                Next

                            End If

                            DGV_DisplayExt.Rows(j).Cells(5).Value = closingAmt
                        End If
                    Next
                Catch ex As Exception

                End Try
                ' This alignment applies to the grid display. The sheet receives only the pasted
                ' text and is aligned separately below.
                DGV_DisplayExt.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                DGV_DisplayExt.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight


                ' The workbook name is captured so the workbook can be activated by name just
                ' before the sheet is added.
                Dim workbook21 As String = Globals.ThisAddIn.Application.ActiveWorkbook.Name
                ' A ledger whose reply gives no rows gets no sheet, and the loop moves on to the
                ' next ledger.
                If DGV_DisplayExt.RowCount = 0 Then
                    EndProgressBar()
                Else

                    Globals.ThisAddIn.Application.Workbooks(workbook21).Activate()
                    ' Worksheets.Add receives the current active sheet as its After argument, so
                    ' the new sheet is placed right after it and becomes the active sheet. Every
                    ' later ActiveSheet call in this branch refers to the new sheet.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Activate()
                    'Create a new worksheet in the opened workbook
                    Dim ws As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(Type.Missing, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name), Type.Missing, Type.Missing)

                    ' Setting Name throws when Excel refuses the name, for example when another
                    ' sheet already uses it. The catch then builds a shorter name with a
                    ' millisecond suffix.
                    Try

                        ' Only "&amp;" is turned back into "&" before the name is used for the
                        ' sheet.
                        LedgerName1 = Ledger.Replace("&amp;", "&")
                        LedgerName1 = REMOVEALPHANUMERIC(LedgerName1)
                        LedgerName1 = LedgerName1.Replace(" ", "_")
                        ' Excel allows at most 31 characters in a sheet name, and "SD_" plus 28
                        ' characters fills that exactly. Substring throws when the name is
                        ' shorter, and the catch keeps it whole.
                        Try
                            LedgerName1 = LedgerName1.Substring(0, 28)
                        Catch ex As Exception
                            LedgerName1 = LedgerName1
                        End Try

                        Globals.ThisAddIn.Application.ActiveSheet.Name = "SD_" & LedgerName1

                    Catch ex As Exception
                        ' The fallback keeps 20 characters and appends "_" and the current
                        ' millisecond, 0 to 999, so the longest result is 3 + 20 + 1 + 3 = 27
                        ' characters. If this name is refused too, the error goes to the outer
                        ' catch and the remaining ledgers are not processed.
                        LedgerName2 = Ledger.Replace("&amp;", "&")
                        LedgerName2 = REMOVEALPHANUMERIC(LedgerName2)
                        LedgerName2 = LedgerName2.Replace(" ", "_")
                        Try
                            LedgerName2 = LedgerName2.Substring(0, 20)
                        Catch ex2 As Exception
                            LedgerName2 = LedgerName2
                        End Try
                        LedgerName2 = LedgerName2 & "_" & Now.Millisecond
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "SD_" & LedgerName2

                    End Try

                    Try
                        Delimiters()
                    Catch ex As Exception

                    End Try

                    ' Row 1 receives the grid's column header texts, starting at column A. Grid
                    ' column c lands in sheet column c + 1.
                    For j As Integer = 0 To DGV_DisplayExt.Columns.Count - 1
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1) = DGV_DisplayExt.Columns(j).HeaderText.ToString()
                    Next

                    Dim xlSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                    Dim missing As Object = Type.Missing
                    xlSheet.Range("A1", missing).EntireRow.Font.Bold = True

                    ' The data rows go through the clipboard. With headers excluded and every cell
                    ' selected, GetClipboardContent yields tab-separated Unicode text. That text
                    ' replaces the clipboard's contents and is pasted at A2, under the header row.
                    DGV_DisplayExt.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    DGV_DisplayExt.SelectAll()
                    Dim result1 As String = TryCast(DGV_DisplayExt.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                    Clipboard.SetText(result1, TextDataFormat.UnicodeText)

                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Paste

                    releaseObject1(xlSheet)
                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    ' Row 2 is selected before FreezePanes, so the panes freeze above it and the
                    ' header row stays visible while scrolling.
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select

                    Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                    Dim x1 As Object
                    ' AutoFit has already widened each used column. Here any column wider than 80
                    ' is capped at 80 with wrapping turned on: a column of 95 becomes 80 and
                    ' wraps, while one of 40 stays as it is.
                    For x1 = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, x1 + 1).entirecolumn.select()
                        If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                            Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, x1 + 1).entirecolumn.WrapText = True
                        End If
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, x1 + 1).select()
                    Next

                    Try

                        ' Columns A, D, E and F are right-aligned here. Because later formatting
                        ' wins, this overrides the left alignment set on column A above.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
                        Globals.ThisAddIn.Application.Selection.entirecolumn.Select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                        Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.Select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                        Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.Select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                        Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.Select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                        Globals.ThisAddIn.Application.Cells(1, 1).Select

                    Catch ex As Exception

                    End Try
                    Try
                        ' Columns E and F receive grid columns 4 and 5, the two amount columns,
                        ' and are given the Comma style.
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    Catch ex As Exception
                    End Try
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                    ' The header row is centred again after the column-wide alignments, which had
                    ' also applied left or right alignment to its cells.
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                    Try
                        HormoniseColName()
                    Catch ex As Exception
                    End Try
                    EndProgressBar()

                    Try
                        ' This removes the file that the parse fallback loads from. It runs only
                        ' when the ledger produced rows.
                        If File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                            File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                        End If
                    Catch ex As Exception
                    End Try

                    Try
                        Delete_EmptyColumns()
                    Catch ex As Exception
                    End Try
                    FreezeHeaderRow()

                    Try
                        Delete_EmptyColumns()
                    Catch ex As Exception
                    End Try
                    FreezeHeaderRow()
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                    ' With A1 selected on the new sheet, calling AutoFilter with no arguments
                    ' switches the filter on for the region around that cell.
                    Globals.ThisAddIn.Application.Selection.AutoFilter
                End If

            Next
        Catch ex As Exception
            ' Errors not caught inside the loop end all remaining ledgers here. One example is a
            ' refused fallback sheet name.
            EndProgressBar()
            MessageBox.Show("Error while creating ledger sheets: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

    End Sub


End Class
