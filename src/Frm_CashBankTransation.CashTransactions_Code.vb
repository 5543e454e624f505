' Builds one Excel worksheet of cash transactions per ledger group named in
' Ary_PrimaryGroupLedgers, using voucher data fetched as XML and ledger data read over ODBC. For
' each group, CashTransactions_Code escapes the name and sends an XML export request. It cleans
' and parses the reply into DGV_Display_CT, one grid row per ledger, bank or inventory accounting
' entry, and can add parent and primary group columns from an ODBC ledger list. It then copies the
' grid through the clipboard onto a new sheet. When Chk_CBOBCB is checked, opening and closing
' balance rows for the ledger named "Cash" are loaded through ADODB into a temporary sheet,
' reshaped into the same Debit and Credit columns and pasted in. Steps pass their results through
' shared fields such as RequestXML, gReSecFld, SheetFileName and TblName, and through whichever
' sheet is active, so the order of the calls matters.
Imports Microsoft.Office.Interop.Excel

Partial Class Frm_CashBankTransation
    Inherits System.Windows.Forms.Form

#Region "Functions"


#Region "Auto Function"
    ''' <summary>
    ''' Reads everything from the form: the two date pickers, the period text boxes, the checkboxes,
    ''' the balance radio buttons and Ary_PrimaryGroupLedgers, which must be filled before the call.
    ''' Each group produces a new sheet placed after the active one, and later steps find it again
    ''' through SheetFileName. The Exit Sub paths return before the MyBase.Dispose at the end, so
    ''' the form stays open after those messages.
    ''' </summary>
    Private Sub CashTransactions_Code()

        ' Alerts stay off for the whole run, so overwriting cells and deleting the temporary
        ' balance sheet raise no Excel prompts. The balance error paths turn screen updating back
        ' on before they show their messages.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' Only the calendar parts are compared, so times on the pickers do not matter. Equal dates
        ' are accepted, and a start date even one day after the end stops the run before any
        ' request is sent.
        If Dtp_StartDate_CT.Value.Date > Dtp_EndDate_CT.Value.Date Then
            MessageBox.Show("Check the Start and End Period dates.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        STartProgressBar1()
        ' The period text boxes are stored as typed, with no date parsing. The same boxes later
        ' supply the Date literals of the opening and closing balance queries.
        gReMaxVal = Txt_StartingPeriod_CT.Text
        gReMinVal = Txt_EndingPeriod_CT.Text
        Try
            ' RequestXML is rebuilt inside the loop, so here it still holds whatever was last
            ' assigned to it. Each pass then stores its own request in gReSecFld, which is passed
            ' to the activity log through ALgReSecFld.
            gReSecFld = RequestXML
        Catch ex As Exception
        End Try
        EndProgressBar()
        ' Each group is handled on its own: the grid is cleared, refilled and written to a fresh
        ' sheet. With an empty list the loop body never runs and control goes straight to the
        ' columnar and trend-line steps.
        For h = 0 To Ary_PrimaryGroupLedgers.Count - 1

            ' Clearing here keeps the previous group's rows out of this group's sheet and out of
            ' the parent lookup below, which scans every grid row.
            DGV_Display_CT.Rows.Clear()


            Dim PGrp_Name As String = Ary_PrimaryGroupLedgers(h).ToString
            ' The progress text shows the name before escaping. Later uses of PGrp_Name, such as
            ' the sheet name and the error message, see the escaped form.
            WINCER_PF.processThread.Show("Extracting """ & PGrp_Name & """ related transactions results...Please wait...")
            ' The group name is placed inside the request XML, so a bare "&" is sent as "&amp;".
            ' The listed accented letters are sent as numeric character references, and
            ' apostrophes and double quotes are dropped.
            If PGrp_Name.Contains("&") Then
                ' The ampersand must be replaced before the accented letters below. Each reference
                ' added there starts with "&", and escaping afterwards would turn "&#194;" into
                ' "&amp;#194;".
                Try
                    PGrp_Name = PGrp_Name.Replace("&", "&amp;")
                Catch ex As Exception
                End Try
            End If
            If PGrp_Name.Contains("'") Then
                Try
                    ' Apostrophes and double quotes are removed rather than escaped, so a group
                    ' typed as Owner's "A" Cash is requested as Owners A Cash.
                    PGrp_Name = PGrp_Name.Replace("'", "")
                Catch ex As Exception
                End Try
            End If
            If PGrp_Name.Contains(ChrW(34)) Then
                Try
                    PGrp_Name = PGrp_Name.Replace(ChrW(34), "")
                Catch ex As Exception
                End Try

            End If
            ' Each listed letter becomes a decimal reference to its Unicode code point. For
            ' example Â (U+00C2) becomes "&#194;" and ẑ becomes "&#7825;". The checks run one
            ' after another on the string as already changed, and accented letters not listed here
            ' are sent unchanged.
            If PGrp_Name.Contains("Â") Then
                Try
                    PGrp_Name = PGrp_Name.Replace("Â", "&#194;")
                Catch ex As Exception
                End Try
            End If
            If PGrp_Name.Contains("Ĉ") Then
                Try
                    PGrp_Name = PGrp_Name.Replace("Ĉ", "&#264;")
                Catch ex As Exception
                End Try
            End If
            If PGrp_Name.Contains("Ê") Then
                Try
                    PGrp_Name = PGrp_Name.Replace("Ê", "&#202;")
                Catch ex As Exception
                End Try
            End If
            If PGrp_Name.Contains("Ĝ") Then
                Try
                    PGrp_Name = PGrp_Name.Replace("Ĝ", "&#284;")
                Catch ex As Exception
                End Try
            End If
            If PGrp_Name.Contains("Ĥ") Then
                Try
                    PGrp_Name = PGrp_Name.Replace("Ĥ", "&#292;")
                Catch ex As Exception
                End Try
            End If
            If PGrp_Name.Contains("Î") Then
                Try
                    PGrp_Name = PGrp_Name.Replace("Î", "&#206;")
                Catch ex As Exception
                End Try
            End If
            If PGrp_Name.Contains("Ĵ") Then
                Try
                    PGrp_Name = PGrp_Name.Replace("Ĵ", "&#308;")
                Catch ex As Exception
                End Try
            End If
            If PGrp_Name.Contains("Ô") Then
                Try
                    PGrp_Name = PGrp_Name.Replace("Ô", "&#212;")
                Catch ex As Exception
                End Try
            End If
            If PGrp_Name.Contains("Ŝ") Then
                Try
                    PGrp_Name = PGrp_Name.Replace("Ŝ", "&#348;")
                Catch ex As Exception
                End Try
            End If
            If PGrp_Name.Contains("Û") Then
                Try
                    PGrp_Name = PGrp_Name.Replace("Û", "&#219;")
                Catch ex As Exception
                End Try
            End If
            If PGrp_Name.Contains("Ŵ") Then
                Try
                    PGrp_Name = PGrp_Name.Replace("Ŵ", "&#372;")
                Catch ex As Exception
                End Try
            End If
            If PGrp_Name.Contains("Ŷ") Then
                Try
                    PGrp_Name = PGrp_Name.Replace("Ŷ", "&#374;")
                Catch ex As Exception
                End Try
            End If
            If PGrp_Name.Contains("Ẑ") Then
                Try
                    PGrp_Name = PGrp_Name.Replace("Ẑ", "&#7824;")
                Catch ex As Exception
                End Try
            End If
            If PGrp_Name.Contains("â") Then
                Try
                    PGrp_Name = PGrp_Name.Replace("â", "&#226;")
                Catch ex As Exception
                End Try
            End If
            If PGrp_Name.Contains("ĉ") Then
                Try
                    PGrp_Name = PGrp_Name.Replace("ĉ", "&#265;")
                Catch ex As Exception
                End Try
            End If
            If PGrp_Name.Contains("ê") Then
                Try
                    PGrp_Name = PGrp_Name.Replace("ê", "&#234;")
                Catch ex As Exception
                End Try
            End If
            If PGrp_Name.Contains("ĝ") Then
                Try
                    PGrp_Name = PGrp_Name.Replace("ĝ", "&#285;")
                Catch ex As Exception
                End Try
            End If
            If PGrp_Name.Contains("ĥ") Then
                Try
                    PGrp_Name = PGrp_Name.Replace("ĥ", "&#293;")
                Catch ex As Exception
                End Try
            End If
            If PGrp_Name.Contains("î") Then
                Try
                    PGrp_Name = PGrp_Name.Replace("î", "&#238;")
                Catch ex As Exception
                End Try
            End If
            If PGrp_Name.Contains("ĵ") Then
                Try
                    PGrp_Name = PGrp_Name.Replace("ĵ", "&#309;")
                Catch ex As Exception
                End Try
            End If
            If PGrp_Name.Contains("ô") Then
                Try
                    PGrp_Name = PGrp_Name.Replace("ô", "&#244;")
                Catch ex As Exception
                End Try
            End If
            If PGrp_Name.Contains("ŝ") Then
                Try
                    PGrp_Name = PGrp_Name.Replace("ŝ", "&#349;")
                Catch ex As Exception
                End Try
            End If
            If PGrp_Name.Contains("û") Then
                Try
                    PGrp_Name = PGrp_Name.Replace("û", "&#251;")
                Catch ex As Exception
                End Try
            End If
            If PGrp_Name.Contains("ŵ") Then
                Try
                    PGrp_Name = PGrp_Name.Replace("ŵ", "&#373;")
                Catch ex As Exception
                End Try
            End If
            If PGrp_Name.Contains("ŷ") Then
                Try
                    PGrp_Name = PGrp_Name.Replace("ŷ", "&#375;")
                Catch ex As Exception
                End Try
            End If
            If PGrp_Name.Contains("ẑ") Then
                Try
                    PGrp_Name = PGrp_Name.Replace("ẑ", "&#7825;")
                Catch ex As Exception
                End Try
            Else
                PGrp_Name = PGrp_Name
            End If
            Dim ResponseData As String = Nothing
            RequestXML = Nothing
            ' Dates are written as day/month/year without zero padding and wrapped in literal
            ' double quotes, so 5 April 2024 goes out as "5/4/2024" with the quotes. The escaped
            ' group name fills CHILDOF. FETCH names ALLLEDGERENTRIES.LIST, PARTYNAME and
            ' Narration, and the other fields read below, such as DATE and VOUCHERNUMBER, are not
            ' listed there.
            RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>Vouchers of Party</ID></HEADER><BODY><DESC><STATICVARIABLES><SVFROMDATE TYPE=""Date"">""" & Dtp_StartDate_CT.Value.Day & "/" & Dtp_StartDate_CT.Value.Month & "/" & Dtp_StartDate_CT.Value.Year & """</SVFROMDATE><SVTODATE TYPE=""Date"">""" & Dtp_EndDate_CT.Value.Day & "/" & Dtp_EndDate_CT.Value.Month & "/" & Dtp_EndDate_CT.Value.Year & """</SVTODATE><EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No""><TYPE>VOUCHERS:LEDGER</TYPE><CHILDOF>""" & PGrp_Name & """</CHILDOF><FETCH>ALLLEDGERENTRIES.LIST,PARTYNAME,Narration</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
            ' gReSecFld holds each group's request in turn. It is copied to ALgReSecFld for the
            ' activity log once the group's sheet is built.
            gReSecFld = RequestXML
            ResponseData = Nothing
            ' Response_TallyRequest takes no argument, so whatever it sends has to come from state
            ' set beforehand, such as RequestXML above. Keep the assignments before this call.
            ResponseData = Response_TallyRequest()
            Try
                ' Every question mark is removed from the whole reply, inside text values too, so
                ' a narration "Paid?" arrives as "Paid". If the call returned Nothing, Replace
                ' throws and the empty Catch leaves ResponseData as Nothing for the check below.
                ResponseData = ResponseData.Replace("?", "")
            Catch ex As Exception
            End Try
            Try
                HttpReplace()

            Catch ex As Exception

            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            EndProgressBar()
            STartProgressBar()


            ' In Visual Basic a string compared with = Nothing is also true when it is empty. A
            ' missing or empty reply therefore ends the whole method here, skipping the remaining
            ' groups, the columnar and trend-line steps and the final Dispose.
            If ResponseData = Nothing Then
                EndProgressBar()
                Exit Sub
            End If
            Try
                Dim inputXML As String = ResponseData
                ' Encoded line breaks and &quot; are removed as text before parsing, so they
                ' disappear rather than being decoded. A narration sent as "Paid&#13;&#10;cash"
                ' arrives as "Paidcash".
                Dim regex As New System.Text.RegularExpressions.Regex("&#13;&#10;|&#10;|&#13;|&quot;", System.Text.RegularExpressions.RegexOptions.Compiled)
                Dim cleanXML = regex.Replace(inputXML, "")
                ResponseData = cleanXML
            Catch ex As Exception
            End Try
            Try
                ' U+0005 is a control character that XML 1.0 does not allow. It is turned into a
                ' space so that XmlDocument.Load does not reject the reply for it.
                ResponseData = ResponseData.Replace(Char.ConvertFromUtf32(5), " ")
            Catch ex As Exception

            End Try
            Try
                Dim XMLDoc As New System.Xml.XmlDocument

                Try
                    ' The reply is parsed straight from the string first. If that fails,
                    ' GetNewXMLFile receives the same text and the document is read from the
                    ' test_Db.XML file under pfFolderPath. That file is deleted once the group's
                    ' sheet is finished. A failure of the fallback is caught at the end of this
                    ' block and reported for the group.
                    XMLDoc.Load(New System.IO.StringReader(ResponseData))

                Catch ex As Exception
                    GetNewXMLFile(ResponseData)
                    XMLDoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try
                Dim nodeList As System.Xml.XmlNodeList
                ' Only VOUCHER elements at this exact absolute path are read. A reply with a
                ' different root or nesting gives no grid rows, and the group's new sheet is left
                ' without data.
                nodeList = XMLDoc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")


                For Each node As System.Xml.XmlNode In nodeList


                    Dim v_Date As String = ""
                    Dim v_VoucherTypeName As String = ""
                    Dim v_VoucherNumber As String = ""
                    Dim v_PartyName As String = ""
                    Dim v_Narration As String = Nothing
                    Dim _MonthName As String = Nothing
                    ' The default "NO" matters only when ISOPTIONAL is missing. Even then the read
                    ' below throws first and the default is kept.
                    Dim v_IsOptional As String = "NO"

                    ' The four reads share one Try, so the first missing element stops the rest. A
                    ' voucher without DATE also loses its type, number and optional flag, which
                    ' stay empty.
                    Try
                        v_Date = node.SelectSingleNode("DATE").InnerText
                        v_VoucherTypeName = node.SelectSingleNode("VOUCHERTYPENAME").InnerText
                        v_VoucherNumber = node.SelectSingleNode("VOUCHERNUMBER").InnerText
                        v_IsOptional = node.SelectSingleNode("ISOPTIONAL").InnerText
                        ' The comparison ignores case. An optional voucher numbered 12 is shown as
                        ' "(Optional)12" on every row it produces.
                        If LCase(v_IsOptional) = LCase("Yes") Then
                            v_VoucherNumber = "(Optional)" & v_VoucherNumber

                        End If
                    Catch ex As Exception
                    End Try

                    ' Party and narration are read in separate Try blocks, so either may be
                    ' missing on its own. A missing party leaves "" and a missing narration leaves
                    ' Nothing, which shows as an empty cell.
                    Try
                        v_PartyName = node.SelectSingleNode("PARTYNAME").InnerText
                    Catch ex As Exception
                    End Try
                    Try
                        v_Narration = node.SelectSingleNode("NARRATION").InnerText
                    Catch ex As Exception
                    End Try
                    Try
                        If (v_Date IsNot Nothing Or v_Date <> "") Then

                            ' DATE is taken as eight characters, yyyymmdd. For "20240405" this
                            ' gives "05 " & GetMonthName("04") & " 2024". A DATE shorter than
                            ' eight characters makes the fallback in the Catch throw as well,
                            ' which ends this group's voucher loop through the outer Catch and its
                            ' message.
                            _MonthName = CDate(v_Date.Substring(6, 2) & "/" & v_Date.Substring(4, 2) & "/" & v_Date.Substring(0, 4))
                            _MonthName = v_Date.Substring(6, 2) & " " & GetMonthName(v_Date.Substring(4, 2)) & " " & v_Date.Substring(0, 4)
                        End If
                    Catch ex As Exception
                        _MonthName = v_Date.Substring(6, 2) & " " & GetMonthName(v_Date.Substring(4, 2)) & " " & v_Date.Substring(0, 4)
                    End Try


                    Try
                        DGV_Display_CT.Refresh()
                        ' Setting 11 columns before each Rows.Add makes sure cells 0 to 10 exist.
                        ' Cell 10 is the highest index written.
                        DGV_Display_CT.ColumnCount = 11
                    Catch ex As Exception
                    End Try
                    ' This row belongs to the voucher. Date, type, number, party and narration go
                    ' in cells 0, 2, 3, 6 and 7 now, and the first entry of any list below adds
                    ' the ledger and amount to it.
                    DGV_Display_CT.Rows.Add()
                    DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(0).Value = _MonthName
                    DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(2).Value = v_VoucherTypeName
                    DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(3).Value = v_VoucherNumber
                    DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(6).Value = v_PartyName
                    DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(7).Value = v_Narration

                    Dim nodeLedgerList As System.Xml.XmlNodeList = Nothing
                    nodeLedgerList = node.SelectNodes("LEDGERENTRIES.LIST")
                    ' t counts entries over all three lists of the voucher, not per list. For a
                    ' voucher with two LEDGERENTRIES.LIST entries and one ALLLEDGERENTRIES.LIST
                    ' entry, t runs 0, 1, 2. Three grid rows result, and only the first carries
                    ' the narration.
                    Dim t As Integer = 0
                    For Each Lnode As System.Xml.XmlNode In nodeLedgerList
                        ' t = 0 happens only for the voucher's first entry, which fills the row
                        ' already added above. Every later entry adds a row that repeats date,
                        ' type, number and party and leaves the narration empty.
                        If t = 0 Then
                            Dim LedgerName As String = ""
                            Dim Amount As String = ""
                            Try
                                LedgerName = Lnode.SelectSingleNode("LEDGERNAME").InnerText
                                Amount = Lnode.SelectSingleNode("AMOUNT").InnerText
                            Catch ex As Exception
                            End Try

                            DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(1).Value = LedgerName
                            ' Any amount text containing "-" goes to cell 4 and any other to cell
                            ' 5. On the sheet these become columns E and F, the same columns the
                            ' balance rows use for Debit and Credit.
                            If Amount.Contains("-") Then
                                If Amount.Contains("=") Then
                                    ' Text containing "=" keeps only the part after the first "=".
                                    ' For example "X = -₹ 8000.00" gives " -₹ 8000.00", from which
                                    ' "-₹ " is removed, leaving " 8000.00" for the later digit
                                    ' filter. An amount with nothing after the "=" throws on
                                    ' strArray(1), and nothing catches it here.
                                    Dim strArray() As String = Amount.Split(New Char() {"="c})
                                    DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(4).Value = strArray(1).Replace("-₹ ", "")
                                Else
                                    DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(4).Value = Amount.Replace("-", "")
                                End If
                            Else
                                If Amount.Contains("=") Then
                                    Dim strArray() As String = Amount.Split(New Char() {"="c})
                                    DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(5).Value = strArray(1).Replace(" ₹ ", "")
                                Else
                                    DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(5).Value = Amount
                                End If
                            End If
                        Else
                            Try
                                DGV_Display_CT.Refresh()
                                DGV_Display_CT.ColumnCount = 11
                            Catch ex As Exception
                            End Try
                            DGV_Display_CT.Rows.Add()
                            DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(0).Value = _MonthName
                            DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(2).Value = v_VoucherTypeName
                            DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(3).Value = v_VoucherNumber
                            DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(6).Value = v_PartyName
                            Dim LedgerName As String = ""
                            Dim Amount As String = ""
                            Try
                                LedgerName = Lnode.SelectSingleNode("LEDGERNAME").InnerText
                                Amount = Lnode.SelectSingleNode("AMOUNT").InnerText
                            Catch ex As Exception
                            End Try

                            DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(1).Value = LedgerName
                            If Amount.Contains("-") Then
                                If Amount.Contains("=") Then
                                    Dim strArray() As String = Amount.Split(New Char() {"="c})
                                    DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(4).Value = strArray(1).Replace("-₹ ", "")
                                Else
                                    DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(4).Value = Amount.Replace("-", "")
                                End If
                            Else
                                If Amount.Contains("=") Then
                                    Dim strArray() As String = Amount.Split(New Char() {"="c})
                                    DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(5).Value = strArray(1).Replace(" ₹ ", "")
                                Else
                                    DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(5).Value = Amount
                                End If
                            End If

                        End If
                        t = t + 1
                    Next

                    ' t continues from the LEDGERENTRIES.LIST loop. A voucher whose first entry
                    ' came from that list therefore adds a new row for every entry found here.
                    Try
                        Dim nodeAllLedgerList As System.Xml.XmlNodeList = Nothing
                        nodeAllLedgerList = node.SelectNodes("ALLLEDGERENTRIES.LIST")
                        For Each AlLedgnode As System.Xml.XmlNode In nodeAllLedgerList
                            If t = 0 Then

                                Dim LedgerName_AL As String = ""
                                Dim Amount_AL As String = ""
                                Try
                                    LedgerName_AL = AlLedgnode.SelectSingleNode("LEDGERNAME").InnerText
                                    Amount_AL = AlLedgnode.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try

                                DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(1).Value = LedgerName_AL
                                If Amount_AL.Contains("-") Then
                                    If Amount_AL.Contains("=") Then
                                        Dim strArray() As String = Amount_AL.Split(New Char() {"="c})
                                        DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(4).Value = strArray(1).Replace("-₹ ", "")
                                    Else
                                        DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(4).Value = Amount_AL.Replace("-", "")
                                    End If
                                Else
                                    If Amount_AL.Contains("=") Then
                                        Dim strArray() As String = Amount_AL.Split(New Char() {"="c})
                                        DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(5).Value = strArray(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(5).Value = Amount_AL
                                    End If
                                End If
                                Dim AL_TransactionType As String = Nothing
                                Try
                                    ' Only rows from ALLLEDGERENTRIES.LIST get cell 10. The value
                                    ' comes from the first BANKALLOCATIONS.LIST child that has a
                                    ' TRANSACTIONTYPE, and it stays Nothing when there is none.
                                    AL_TransactionType = AlLedgnode.SelectSingleNode("BANKALLOCATIONS.LIST/TRANSACTIONTYPE").InnerText
                                Catch ex As Exception

                                End Try
                                DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(10).Value = AL_TransactionType
                            Else
                                Try
                                    DGV_Display_CT.Refresh()
                                    DGV_Display_CT.ColumnCount = 11
                                Catch ex As Exception
                                End Try
                                DGV_Display_CT.Rows.Add()
                                DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(0).Value = _MonthName
                                DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(2).Value = v_VoucherTypeName
                                DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(3).Value = v_VoucherNumber
                                DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(6).Value = v_PartyName

                                Dim LedgerName_AL As String = ""
                                Dim Amount_AL As String = ""
                                Try
                                    LedgerName_AL = AlLedgnode.SelectSingleNode("LEDGERNAME").InnerText
                                    Amount_AL = AlLedgnode.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try

                                DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(1).Value = LedgerName_AL
                                If Amount_AL.Contains("-") Then
                                    If Amount_AL.Contains("=") Then
                                        Dim strArray() As String = Amount_AL.Split(New Char() {"="c})
                                        DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(4).Value = strArray(1).Replace("-₹ ", "")
                                    Else
                                        DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(4).Value = Amount_AL.Replace("-", "")
                                    End If
                                Else
                                    If Amount_AL.Contains("=") Then
                                        Dim strArray() As String = Amount_AL.Split(New Char() {"="c})
                                        DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(5).Value = strArray(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(5).Value = Amount_AL
                                    End If
                                End If

                                Dim AL_TransactionType As String = Nothing
                                Try
                                    AL_TransactionType = AlLedgnode.SelectSingleNode("BANKALLOCATIONS.LIST/TRANSACTIONTYPE").InnerText
                                Catch ex As Exception

                                End Try
                                DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(10).Value = AL_TransactionType

                            End If
                            t = t + 1
                        Next
                    Catch ex As Exception
                    End Try
                    Try

                        Dim nodeAllInvList As System.Xml.XmlNodeList = Nothing
                        ' Inventory accounting allocations are read through their parent
                        ' ALLINVENTORYENTRIES.LIST. t keeps counting, so these rows follow the
                        ' ledger rows of the same voucher. No transaction type is read for them.
                        nodeAllInvList = node.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                        For Each AllInvnode As System.Xml.XmlNode In nodeAllInvList

                            If t = 0 Then
                                Dim LedgerName_AI As String = ""
                                Dim Amount_AI As String = ""
                                Try
                                    LedgerName_AI = AllInvnode.SelectSingleNode("LEDGERNAME").InnerText
                                    Amount_AI = AllInvnode.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try

                                DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(1).Value = LedgerName_AI
                                If Amount_AI.Contains("-") Then
                                    If Amount_AI.Contains("=") Then
                                        Dim strArray() As String = Amount_AI.Split(New Char() {"="c})
                                        DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(4).Value = strArray(1).Replace("-₹ ", "")
                                    Else
                                        DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(4).Value = Amount_AI.Replace("-", "")
                                    End If
                                Else
                                    If Amount_AI.Contains("=") Then
                                        Dim strArray() As String = Amount_AI.Split(New Char() {"="c})
                                        DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(5).Value = strArray(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(5).Value = Amount_AI
                                    End If
                                End If

                            Else
                                Try
                                    DGV_Display_CT.Refresh()
                                    DGV_Display_CT.ColumnCount = 11
                                Catch ex As Exception
                                End Try
                                DGV_Display_CT.Rows.Add()
                                DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(0).Value = _MonthName
                                DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(2).Value = v_VoucherTypeName
                                DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(3).Value = v_VoucherNumber
                                DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(6).Value = v_PartyName

                                Dim LedgerName_AI As String = ""
                                Dim Amount_AI As String = ""
                                Try
                                    LedgerName_AI = AllInvnode.SelectSingleNode("LEDGERNAME").InnerText
                                    Amount_AI = AllInvnode.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try

                                DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(1).Value = LedgerName_AI
                                If Amount_AI.Contains("-") Then
                                    If Amount_AI.Contains("=") Then
                                        Dim strArray() As String = Amount_AI.Split(New Char() {"="c})
                                        DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(4).Value = strArray(1).Replace("-₹ ", "")
                                    Else
                                        DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(4).Value = Amount_AI.Replace("-", "")
                                    End If
                                Else
                                    If Amount_AI.Contains("=") Then
                                        Dim strArray() As String = Amount_AI.Split(New Char() {"="c})
                                        DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(5).Value = strArray(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(5).Value = Amount_AI
                                    End If
                                End If
                            End If
                            t = t + 1
                        Next
                    Catch ex As Exception


                    End Try

                Next


            Catch ex As Exception
                ' The message names the escaped group, and the group's processing goes on. Rows
                ' added before the failure stay in the grid and are written to the sheet below.
                MessageBox.Show("The transactions of """ & PGrp_Name & """ could not be read completely. " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try

            ' The ledger lookup runs when either the parent or the primary group column is wanted,
            ' and it fills both. Unwanted columns are deleted from the sheet later by header name.
            If Chk_Parent_CT.Checked = True Or Chk_PrimaryGrp_CT.Checked = True Then
                Try
                    Dim oCon As New System.Data.Odbc.OdbcConnection
                    Dim myTableCB = New System.Data.DataTable()
                    Try
                        ' A 32-bit process (IntPtr.Size 4) uses one DSN and a 64-bit process the
                        ' other, because ODBC data source names are registered separately for each
                        ' bitness.
                        If IntPtr.Size = 4 Then
                            oCon = New System.Data.Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                        ElseIf IntPtr.Size = 8 Then
                            oCon = New System.Data.Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                        End If
                    Catch ex As Exception
                    End Try
                    Dim sqlqueryCB As String = ""
                    ' $Name, $Parent and $_PrimaryGroup arrive as columns 0, 1 and 2 of myTableCB.
                    ' Columns 1 and 2 fill grid cells 8 and 9 for each grid row whose ledger name
                    ' matches column 0.
                    sqlqueryCB = "Select $Name,$Parent,$_PrimaryGroup from ListofAllLedgers"
                    oCon.Open()
                    Dim da As New System.Data.Odbc.OdbcDataAdapter(sqlqueryCB, oCon)
                    da.Fill(myTableCB)
                    oCon.Close()
                    ' Every ledger is compared with every grid row by lower-cased name, so the
                    ' work grows as ledgers times rows. If a name is listed twice, the later match
                    ' wins.
                    For Each row As DataRow In myTableCB.Rows
                        For daR As Integer = 0 To DGV_Display_CT.RowCount - 1
                            If LCase(row(0)) = LCase(DGV_Display_CT.Rows(daR).Cells(1).Value) Then
                                DGV_Display_CT.Rows(daR).Cells(8).Value = row(1)
                                DGV_Display_CT.Rows(daR).Cells(9).Value = row(2)
                            End If
                        Next
                    Next
                Catch ex As Exception
                End Try
            End If


            Try
                ' Amounts are cut down to digits and dots. Cell 4 first loses its minus signs,
                ' then every other character goes, so " 8000.00" becomes "8000.00" and
                ' "1,25,000.50" becomes "125000.50". For Each walks the string as it was when the
                ' loop began, so reassigning myStringOK inside the loop does not change what is
                ' visited.
                For Rrow As Integer = 0 To DGV_Display_CT.Rows.Count - 1
                    If DGV_Display_CT.Rows(Rrow).Cells(4).Value IsNot Nothing Then
                        DGV_Display_CT.Rows(Rrow).Cells(4).Value = DGV_Display_CT.Rows(Rrow).Cells(4).Value.ToString.Replace("-", "")
                        Dim myStringOK As String = DGV_Display_CT.Rows(Rrow).Cells(4).Value
                        If myStringOK = Nothing Then
                        Else
                            For Each Rchar As Char In myStringOK
                                Select Case Rchar
                                    Case "0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c, "."c
                                    Case Else 'Remove the character from the string
                                        myStringOK = myStringOK.Replace(Rchar, String.Empty)
                                End Select
                            Next
                        End If
                        DGV_Display_CT.Rows(Rrow).Cells(4).Value = myStringOK
                    End If
                    ' Cell 5 holds amounts that had no minus sign. The same filter runs here, and
                    ' an empty value passes through unchanged because it compares equal to
                    ' Nothing.
                    If DGV_Display_CT.Rows(Rrow).Cells(5).Value IsNot Nothing Then
                        Dim myStringOK As String = DGV_Display_CT.Rows(Rrow).Cells(5).Value
                        If myStringOK = Nothing Then
                        Else
                            For Each Rchar As Char In myStringOK
                                Select Case Rchar
                                    Case "0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c, "."c
                                    Case Else 'Remove the character from the string
                                        myStringOK = myStringOK.Replace(Rchar, String.Empty)
                                End Select
                            Next
                        End If
                        DGV_Display_CT.Rows(Rrow).Cells(5).Value = myStringOK
                    End If
                Next
            Catch ex As Exception
            End Try

            DGV_Display_CT.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_Display_CT.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight


            ' The activity-log fields are filled just before TCAAT_AddTo_Table(1), so they
            ' describe this group: its request from gReSecFld and the workbook and sheet active at
            ' that moment, which is still the sheet from before this group's new one.
            GFName = "Cash_Book"
            Try
                GetCompanyName()
            Catch ex As Exception
            End Try
            ALgReActualFuncName = GFName
            ALgReFirstFld = gReFirstFld
            ALgReSecFld = gReSecFld
            Try
                ActivityLogWrkBkName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
            Catch ex As Exception
            End Try
            Try
                ActivityLogWrkShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Catch ex As Exception
            End Try
            Try
                ActivityLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
            Catch ex As Exception
            End Try
            ALgReintFld = "Cash Transactions"

            TCAAT_AddTo_Table(1)
            ' Both branches add and name a new sheet. The empty-grid branch leaves it blank, and
            ' it later receives "No Records Found" unless balance rows are pasted onto it.
            If DGV_Display_CT.RowCount = 0 Then
                ' Worksheets.Add with an empty first argument and a sheet as the second places the
                ' new sheet after that sheet and makes it active. Every ActiveSheet call that
                ' follows relies on this.
                Dim NeWsheetName As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                Dim RefFunName As String
                ' The name starts from the escaped group name passed through REMOVEALPHANUMERIC,
                ' with "_Trans" appended. ListOfSheetNames then gives the name actually tried,
                ' which is read back so that SheetFileName matches the tab exactly.
                RefFunName = REMOVEALPHANUMERIC(PGrp_Name)
                Try
                    RefFunName = RefFunName & "_Trans"
                    SheetFileName = ListOfSheetNames(RefFunName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
                    SheetFileName = Globals.ThisAddIn.Application.ActiveSheet.Name
                Catch ex As Exception
                    ' If naming fails, SheetFileName still holds its earlier value. The current
                    ' second (0 to 59) is appended to it and tried instead, and Org_ShtName keeps
                    ' that name.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName & Now.Second
                    SheetFileName = Globals.ThisAddIn.Application.ActiveSheet.Name
                    Org_ShtName = SheetFileName
                End Try


            Else
                Dim NeWsheetName As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                Dim RefFunName As String
                RefFunName = REMOVEALPHANUMERIC(PGrp_Name)
                Try
                    RefFunName = RefFunName & "_Trans"
                    SheetFileName = ListOfSheetNames(RefFunName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
                    SheetFileName = Globals.ThisAddIn.Application.ActiveSheet.Name
                Catch ex As Exception
                    Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName & Now.Second
                    SheetFileName = Globals.ThisAddIn.Application.ActiveSheet.Name
                    Org_ShtName = SheetFileName
                End Try
                Try
                    Delimiters()
                Catch ex As Exception
                End Try

                For Cols As Integer = 0 To DGV_Display_CT.Columns.Count - 1
                    ' Row 1 takes the grid's header texts. The later deletions and the "$" cleanup
                    ' find columns by these texts, such as "Narration" and "PartyLedgerName".
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, Cols + 1) = DGV_Display_CT.Columns(Cols).HeaderText.ToString()
                Next
                Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim misValue As Object = System.Reflection.Missing.Value
                Dim excel3 = xlWorkSheet
                excel3.Range("A1", misValue).entirerow.font.bold = True

                ' The grid is copied as tab-separated Unicode text without headers and pasted from
                ' A2. This replaces whatever was on the user's clipboard, which is cleared
                ' afterwards. With 11 columns and 40 rows the target runs from A2 to row 41 of the
                ' column returned by ConvertToLetter(11).
                DGV_Display_CT.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_Display_CT.SelectAll()
                Dim data As String = TryCast(DGV_Display_CT.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(data, System.Windows.Forms.TextDataFormat.UnicodeText)
                excel3.Range("A2:" & ConvertToLetter(DGV_Display_CT.ColumnCount) & DGV_Display_CT.RowCount + 1, misValue).Select()
                excel3.Paste()
                Clipboard.Clear()
                excel3 = Nothing
                releaseObject1(xlWorkSheet)

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                ' Any column wider than 80 after autofit is capped at 80 and set to wrap, so long
                ' text such as narrations grows the row height instead of the width.
                For cols As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, cols + 1).entirecolumn.select()
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, cols + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, cols + 1).select()
                Next
                Try
                    ' Columns A, D, E and F hold the date, the voucher number and the two amount
                    ' cells from grid columns 4 and 5, and they are right aligned.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 1).select()
                Catch ex As Exception
                End Try
            End If

            FreezeHeaderRow()

            Try
                ' E and F are the amount columns at this point. They are styled before any
                ' deletion, and the deletions below only remove columns from G onward.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = ("Comma")
            Catch ex As Exception
            End Try


            Try
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                Globals.ThisAddIn.Application.ScreenUpdating = False
                ' Columns are checked from 15 down to 1. Deleting a column shifts only the columns
                ' to its right, and those have already been checked, so no column is skipped.
                For i As Integer = 15 To 1 Step -1
                    If Chk_PrimaryGrp_CT.Checked <> True Then
                        ' Each optional column is found by its header text, not by position.
                        ' Renaming a grid header breaks its removal silently, because the
                        ' comparison then never matches.
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "PrimaryGroup" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    End If
                    If Chk_Parent_CT.Checked <> True Then
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "Parent" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    End If
                    If Chk_Narration_CT.Checked <> True Then
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "Narration" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    End If
                    If Chk_PartyName_CT.Checked <> True Then
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "PartyLedgerName" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    End If
                    If Chk_TransType_CT.Checked <> True Then
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "Trans_Type" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    End If
                Next
            Catch ex As Exception
            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            EndProgressBar()
            Try
                ' The fallback parse file is removed after each group. A later group whose reply
                ' parses directly therefore cannot pick up stale data from it.
                If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try


            ' The balance block builds a temporary sheet holding one opening and one closing row
            ' for the ledger named "Cash". It reshapes that sheet to match columns A to F of the
            ' transaction sheet, then pastes it onto the transaction sheet and sorts it in.
            If Chk_CBOBCB.Checked = True Then

                Dim Last_Row As Integer
                ' Last_Row is one past the used range, taken before the temporary sheet is added.
                ' The balance rows are pasted there later, which assumes the used range starts in
                ' row 1.
                Last_Row = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
                Dim ob_sql As String = Nothing
                Dim cb_sql As String = Nothing
                ' The start period text becomes the Date literal, with apostrophes removed so that
                ' it cannot close the quoted literal early; "01-04-2024" yields '01-04-2024' as
                ' [Date]. That column is overwritten with StartDate1 below. Blank Debit and Credit
                ' columns are included so the recordset already has the seven-column shape that
                ' the sign split fills.
                ob_sql = "'" & Txt_StartingPeriod_CT.Text.Replace("'", "") & "' as [Date] ,$Name as [Ledger Name],'OB' as [VrcType],' ' as [VrcNo], $OpeningBalance,' ' as Debit,' ' as Credit"
                ' The closing query mirrors the opening one, using the end period text and
                ' $_ClosingBalance. Its rows later get EndDate1 as their date.
                cb_sql = "'" & Txt_EndingPeriod_CT.Text.Replace("'", "") & "' as [Date] ,$Name as [Ledger Name],'CB' as [VrcType],' ' as [VrcNo], $_ClosingBalance,' ' as Debit, ' ' as Credit"
                Dim qt As QueryTable
                Dim ODBCCon As Object = Nothing
                Dim Rec2 As Object = Nothing
                Try
                    STartProgressBar()
                    Try
                        If IntPtr.Size = 4 Then
                            ' The DSN is again chosen by process bitness. A connection failure
                            ' shows the message and leaves the method, skipping this group's
                            ' remaining steps, the other groups and the final Dispose.
                            ODBCCon = CreateObject("ADODB.Connection")
                            ODBCCon.Open("DSN=TallyODBC_9000;")
                        ElseIf IntPtr.Size = 8 Then
                            ODBCCon = CreateObject("ADODB.Connection")
                            ODBCCon.Open("DSN=TallyODBC64_9000;")
                        End If
                    Catch ex As Exception

                        EndProgressBar()
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End Try

                    Dim colCount As Integer = 1
                    Try
                        ''''''''''''''''''''''' Based on Radio button selection - Query the Ledgers Data *****************************

                        Rec2 = CreateObject("ADODB.Recordset")
                        ' CursorLocation 3 is ADO's client-side cursor. The 1 and 3 passed to Open
                        ' are the keyset cursor type and the optimistic lock type.
                        Rec2.CursorLocation = 3

                        Try
                            ' "All" takes the Cash ledger whatever its opening balance, while
                            ' "greater than zero" drops it when its opening balance is zero or
                            ' negative. When neither button is checked, the recordset is never
                            ' opened.
                            If Rb_OBCB_All.Checked Then
                                Rec2.Open("Select " & ob_sql & " from  Ledger Where $Name = ""Cash""", ODBCCon, 1, 3)
                            ElseIf Rb_OBCB_GrZero.Checked Then
                                Rec2.Open("Select " & ob_sql & " from  Ledger Where $Name = ""Cash"" And $OpeningBalance > 0", ODBCCon, 1, 3)
                            End If
                        Catch ex As Exception
                        End Try
                        Try
                            HttpReplace()
                        Catch ex As Exception
                        End Try
                    Catch ex As Exception
                        EndProgressBar()
                        Globals.ThisAddIn.Application.ScreenUpdating = True

                        MessageBox.Show("Tally is not Connected.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End Try
                    ' Sheets.Add without arguments inserts the sheet before the active one and
                    ' activates it. TblName remembers the name actually given, including the
                    ' minute suffix used when "TrailBalance" already exists, so the sheet can be
                    ' deleted later.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "TrailBalance"
                        TblName = "TrailBalance"
                    Catch ex As Exception
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "TrailBalance" & "_" & Now.Minute
                        TblName = "TrailBalance" & "_" & Now.Minute
                    End Try
                    Try
                        Delimiters()
                    Catch ex As Exception
                    End Try

                    ' The query table writes a row of field names at A1 and the opening rows under
                    ' it. Its header row becomes the header row of the temporary sheet.
                    qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=Rec2, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                    qt.Refresh()
                    Try
                        If Rec2.State <> 0 Then Rec2.Close()
                        Rec2 = CreateObject("ADODB.Recordset")
                        Rec2.CursorLocation = 3

                        ' The opening recordset is closed and a new one is opened on the same
                        ' connection for the closing row. Both query tables draw on the one
                        ' ODBCCon, which is closed after the second refresh.
                        Rec2.Open("Select " & cb_sql & " from  Ledger Where $Name =""Cash""", ODBCCon, 1, 3)

                        Try
                            HttpReplace()
                        Catch ex As Exception
                        End Try
                    Catch ex As Exception
                        EndProgressBar()
                        Globals.ThisAddIn.Application.ScreenUpdating = True

                        MessageBox.Show("Tally is not Connected.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End Try
                    Try
                        HttpReplace()
                    Catch ex As Exception
                    End Try
                    ' CB_Row is the first free row after the opening block. With a header and one
                    ' opening row, CB_Row is 3: the closing query writes its own header to row 3
                    ' and its data to row 4.
                    Dim CB_Row As Integer = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1


                    qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=Rec2, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A" & CB_Row))
                    cDs = New DataSet
                    qt.Refresh()

                    ODBCCon.Close()
                    ODBCCon = Nothing

                    Try
                        Dim firstDate As Date = StartDate1
                        Dim LastDate As Date = EndDate1
                        Globals.ThisAddIn.Application.DisplayAlerts = False

                        Globals.ThisAddIn.Application.Cells(1, 1).select()
                        Dim Rng As Object
                        Rng = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight))
                        Rng.Select()


                        ' The field names in the header row, up to its first empty cell, lose
                        ' their "$", so "$Name" in the header becomes "Name". Data rows are
                        ' outside this selection.
                        Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, _
                        SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                        ReplaceFormat:=False)
                        ' delete Unwanted Row

                        Globals.ThisAddIn.Application.Rows(CB_Row & ":" & CB_Row).select()
                        ' Row CB_Row holds the closing query's own header row. After deleting it,
                        ' the closing data moves up into CB_Row, so the opening and closing rows
                        ' form one block under a single header.
                        Globals.ThisAddIn.Application.Selection.entirerow.delete(Shift:=XlDirection.xlUp)
                        Dim Last, L As Integer

                        Last = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count
                        ' Rows above CB_Row are opening rows and get firstDate, and rows from
                        ' CB_Row down are closing rows and get LastDate. In the example, row 2
                        ' gets StartDate1 and row 3 gets EndDate1.
                        For L = 2 To Last
                            If L >= CB_Row Then
                                Globals.ThisAddIn.Application.Cells(L, 1).value = LastDate
                            Else
                                Globals.ThisAddIn.Application.Cells(L, 1).value = firstDate
                            End If

                            Try
                                ' The balance in column 5 is split by sign. A positive balance
                                ' goes to column 7 (Credit) with 0 in Debit, and zero or a
                                ' negative balance goes as its absolute value to column 6 (Debit)
                                ' with 0 in Credit. A balance of -12500 gives Debit 12500 and
                                ' Credit 0.
                                If Globals.ThisAddIn.Application.Cells(L, 5).value > 0 Then

                                    Globals.ThisAddIn.Application.Cells(L, 7).value = Globals.ThisAddIn.Application.Cells(L, 5).value
                                    Globals.ThisAddIn.Application.Cells(L, 6).value = 0
                                Else
                                    Globals.ThisAddIn.Application.Cells(L, 7).value = 0
                                    Globals.ThisAddIn.Application.Cells(L, 6).value = Math.Abs(Globals.ThisAddIn.Application.Cells(L, 5).value)
                                End If
                            Catch ex As Exception
                            End Try
                        Next L

                        ' Removing the raw balance column leaves Date, Ledger Name, VrcType,
                        ' VrcNo, Debit and Credit in A to F. Debit then lines up with column E of
                        ' the transaction sheet, which holds the amounts that had a minus sign.
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(5).EntireColumn.Delete()

                        Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                        Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                        Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                        Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                        Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()


                        Dim sAddress As String
                        ' The used range address is shifted to start at row 2 so the header is
                        ' excluded; "$A$1:$F$3" becomes "$A$2:$F$3". This works only when the used
                        ' range begins at A1.
                        sAddress = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.address
                        sAddress = sAddress.Replace("$A$1", "$A$2")
                        Globals.ThisAddIn.Application.ActiveSheet.range(sAddress).select()
                        With Globals.ThisAddIn.Application.ActiveSheet.Sort
                            'Set the Fields to sort.
                            .SortFields.Clear()
                            ' The key is column 2 of the selection, the ledger name, in ascending
                            ' order.
                            .SortFields.Add(Key:=Globals.ThisAddIn.Application.Selection.Columns(2), Order:=Microsoft.Office.Interop.Excel.XlSortOrder.xlAscending)

                            .SetRange(Globals.ThisAddIn.Application.Selection)
                            .Apply()
                        End With
                        Globals.ThisAddIn.Application.Cells(1, 1).select()
                        Globals.ThisAddIn.Application.ActiveSheet.range(sAddress).select()
                        ' The sorted balance rows are copied onto the transaction sheet at
                        ' Last_Row, directly under its data. The sheet is selected by
                        ' SheetFileName, so that field must still name this group's sheet.
                        Globals.ThisAddIn.Application.Selection.Copy()

                        Globals.ThisAddIn.Application.Sheets(SheetFileName).Select()
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A" & Last_Row).Select()

                        Globals.ThisAddIn.Application.ActiveSheet.Paste()

                        ' The transaction sheet is re-sorted from row 2 by its second column, the
                        ' ledger name. Both the pasted balance rows and the transaction rows take
                        ' part.
                        sAddress = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.address
                        sAddress = sAddress.Replace("$A$1", "$A$2")
                        Globals.ThisAddIn.Application.ActiveSheet.range(sAddress).select()
                        With Globals.ThisAddIn.Application.ActiveSheet.Sort
                            'Set the Fields to sort.
                            .SortFields.Clear()
                            .SortFields.Add(Key:=Globals.ThisAddIn.Application.Selection.Columns(2), Order:=Microsoft.Office.Interop.Excel.XlSortOrder.xlAscending)

                            .SetRange(Globals.ThisAddIn.Application.Selection)
                            .Apply()
                        End With


                        Dim UsedAddress As String
                        UsedAddress = Globals.ThisAddIn.Application.ActiveSheet.usedRange.address
                        UsedAddress = UsedAddress.Replace("$", "")
                        Dim rangeSplit As String() = UsedAddress.Split(":")

                        Try
                            ' A final sort orders every row by column A, then by column D,
                            ' treating row 1 as the header. The balance rows are moved back to the
                            ' top and bottom below.
                            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SheetFileName).Sort.SortFields.Clear()
                            With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SheetFileName).Sort.SortFields
                                .Add(Key:=Globals.ThisAddIn.Application.range("A2:A1048576"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                                .Add(Key:=Globals.ThisAddIn.Application.range("D2:D1048576"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                            End With
                            With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SheetFileName).Sort
                                .SetRange(Globals.ThisAddIn.Application.range("A1:XFD1048576"))
                                .Header = XlYesNoGuess.xlYes
                                .MatchCase = False
                                .Orientation = Microsoft.Office.Interop.Excel.Constants.xlBoth
                                .SortMethod = XlSortMethod.xlPinYin
                                .Apply()
                            End With

                        Catch ex As Exception
                        End Try
                        ' Row 2's format is copied down the whole of column A, so the balance
                        ' rows' dates look the same as the transaction dates. Resetting
                        ' CutCopyMode ends Excel's copy mode before the sheet is deleted.
                        Globals.ThisAddIn.Application.Range("A2").Select()
                        Globals.ThisAddIn.Application.Selection.Copy()
                        Globals.ThisAddIn.Application.Range("A1:A1048576").select()
                        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteFormats, _
                        Operation:=Microsoft.Office.Interop.Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks _
                        :=False, Transpose:=False)
                        Globals.ThisAddIn.Application.CutCopyMode = False
                        Globals.ThisAddIn.Application.range("A2").Select()
                        ' Alerts were turned off at the start of this block, so deleting the
                        ' temporary sheet raises no confirmation prompt.
                        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(TblName).delete()
                        Globals.ThisAddIn.Application.Sheets(SheetFileName).Select()
                        Globals.ThisAddIn.Application.Cells(1, 1).select()

                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                            Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                            Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select()
                            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                            Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select()
                            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                            Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select()
                            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                            Globals.ThisAddIn.Application.Cells(1, 1).select()
                        Catch ex As Exception
                        End Try
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select()
                            Globals.ThisAddIn.Application.Selection.Style = ("Comma")
                        Catch ex As Exception
                        End Try

                        Dim LastRowCB As Integer
                        ' LastRowCB is the used-row count, so it is the last data row only when
                        ' the used range starts in row 1.
                        LastRowCB = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Select()
                            ' A cell in column C whose whole value is "CB" is searched for. If its
                            ' row is not already last, it is cut and inserted below the last row,
                            ' so it ends up as the final row. If nothing is found, Select on
                            ' Nothing throws and the empty Catch leaves the rows as they are.
                            Globals.ThisAddIn.Application.Selection.Find(What:="CB" _
                                , After:=Globals.ThisAddIn.Application.ActiveCell _
                                , LookIn:=Microsoft.Office.Interop.Excel.XlFindLookIn.xlFormulas _
                                , LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlWhole _
                                , SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows _
                                , SearchDirection:=Microsoft.Office.Interop.Excel.XlSearchDirection.xlNext _
                                , MatchCase:=False _
                                , SearchFormat:=False).Select()
                            Dim CB_RowNo As String = Globals.ThisAddIn.Application.Selection.Address
                            ' The address of the found cell is passed through REMOVENUMERICAadhar,
                            ' and the result is used as the row number, both in CInt here and in
                            ' the Rows range below.
                            CB_RowNo = REMOVENUMERICAadhar(CB_RowNo)
                            If LastRowCB = CInt(CB_RowNo) Then
                            Else
                                Globals.ThisAddIn.Application.ActiveSheet.Rows(CB_RowNo & ":" & CB_RowNo).Select()
                                Globals.ThisAddIn.Application.Selection.Cut()
                                Globals.ThisAddIn.Application.ActiveSheet.Rows(LastRowCB + 1 & ":" & LastRowCB + 1).Select()
                                Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlDown)
                                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                            End If
                        Catch ex As Exception
                        End Try
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Select()
                            ' The "OB" row is found the same way and moved to row 2, directly
                            ' under the header. Under "greater than zero" there may be no opening
                            ' row, and then nothing moves.
                            Globals.ThisAddIn.Application.Selection.Find(What:="OB" _
                                , After:=Globals.ThisAddIn.Application.ActiveCell _
                                , LookIn:=Microsoft.Office.Interop.Excel.XlFindLookIn.xlFormulas _
                                , LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlWhole _
                                , SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows _
                                , SearchDirection:=Microsoft.Office.Interop.Excel.XlSearchDirection.xlNext _
                                , MatchCase:=False _
                                , SearchFormat:=False).Select()
                            Dim OB_RowNo As String = Globals.ThisAddIn.Application.Selection.Address
                            OB_RowNo = REMOVENUMERICAadhar(OB_RowNo)
                            If OB_RowNo = 2 Then
                            Else
                                Globals.ThisAddIn.Application.ActiveSheet.Rows(OB_RowNo & ":" & OB_RowNo).Select()
                                Globals.ThisAddIn.Application.Selection.Cut()
                                Globals.ThisAddIn.Application.ActiveSheet.Rows("2:2").Select()
                                Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlDown)
                                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                            End If
                        Catch ex As Exception
                        End Try

                    Catch ex As Exception
                        EndProgressBar()
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        MessageBox.Show("The opening and closing balances could not be added to the cash book. " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End Try
                    EndProgressBar()
                Catch ex As Exception
                    EndProgressBar()
                    MessageBox.Show("The opening and closing balances could not be added to the cash book. " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Finally
                    ' The recordset and connection are closed whatever path the block took. On the
                    ' success path ODBCCon is already Nothing, so only Rec2 may still need
                    ' closing.
                    If Rec2 IsNot Nothing AndAlso Rec2.State <> 0 Then Rec2.Close()
                    If ODBCCon IsNot Nothing AndAlso ODBCCon.State <> 0 Then ODBCCon.Close()
                End Try
            End If
            Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).entirerow.font.bold = True

            Catch ex As Exception
            End Try

            Try
                HormoniseColName()
                HormoniseWorksheetName()

            Catch ex As Exception
            End Try

            Try
                Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(SheetFileName).Select()
                ' If cells A2 to E2 are all empty, the sheet is treated as having no data.
                ' Everything is cleared and "No Records Found" is written to A1.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing _
                    And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing _
                    And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing _
                    And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing _
                    And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                End If
            Catch ex As Exception
            End Try
            Delete_DupHeader()

            Try
                ' Add_ParentPriGrp_OBCB runs only when the parent, primary group and balance
                ' options are all checked.
                If Chk_Parent_CT.Checked = True And Chk_PrimaryGrp_CT.Checked And Chk_CBOBCB.Checked = True Then

                    Add_ParentPriGrp_OBCB()
                End If
            Catch ex As Exception
            End Try
            Del_EmpCol()

            Try
                Add_Filter()
                Globals.ThisAddIn.Application.Range("A1").Select()
            Catch ex As Exception
            End Try
            EndProgressBar()
        Next

        Try

            STartProgressBar()

            ' The columnar step runs once, after every group has its sheet.
            If Chk_Columnar2.Checked = True Then
                Code4Columnar()
            End If
        Catch ex As Exception
            EndProgressBar()
        End Try

        ' The trend-line step works on whichever sheet is active at this point. After the loop,
        ' that is the last group's sheet or whatever the columnar step left active.
        If Chk_Cash_TL.Checked Then
            Try

                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' The workbook is saved before the sort and the column deletion that follow.
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()

                Dim RepName As String = Nothing
                RepName = Globals.ThisAddIn.Application.ActiveSheet.Name
                Dim LastRow As Integer = 0
                LastRow = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count

                Dim UsedRang As String = ""
                UsedRang = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address

                ' The used range address splits at ":" into its first and last cell, for example
                ' "$A$1" and "$K$120". The second part, passed through REMOVEALPHA, becomes the
                ' last column of the sort range. A single-cell used range has no second part, and
                ' the resulting exception skips the rest of this block, trend lines included.
                Dim rangeSplit As String() = UsedRang.Split(":")

                Dim Lastcol As String = ""
                Lastcol = rangeSplit(1)
                Lastcol = REMOVEALPHA(Lastcol)
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2:" & Lastcol & LastRow & "").Select()

                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(RepName & "").Sort.SortFields.Clear()
                    With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(RepName & "").Sort.SortFields
                        ' Rows from 2 down are ordered by column B first, then by column A. Header
                        ' is set to xlGuess, although the range already starts below the header.
                        .Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("B2:B" & LastRow & ""), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                        .Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("A2:A" & LastRow & ""), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                    End With
                    With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(RepName & "").Sort
                        .SetRange(Globals.ThisAddIn.Application.ActiveSheet.Range("A2:" & Lastcol & LastRow & ""))
                        .Header = XlYesNoGuess.xlGuess
                        .MatchCase = False
                        .Orientation = Microsoft.Office.Interop.Excel.Constants.xlBoth
                        .SortMethod = XlSortMethod.xlPinYin
                        .Apply()
                    End With

                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()

                Catch ex As Exception
                End Try
                Try
                    Try
                        If Chk_PartyName_CT.Checked = True Then
                        Else
                            Globals.ThisAddIn.Application.DisplayAlerts = False


                            ' The PartyLedgerName column is found by its header in row 1 and
                            ' deleted when the party option is off. If there is no such header,
                            ' Find returns Nothing, Select throws, and the empty Catch leaves the
                            ' sheet unchanged.
                            Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                            With Globals.ThisAddIn.Application.Selection
                                .Find(What:="PartyLedgerName" _
                                    , After:=Globals.ThisAddIn.Application.ActiveCell _
                                    , LookIn:=Microsoft.Office.Interop.Excel.XlFindLookIn.xlFormulas _
                                    , LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlWhole _
                                    , SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows _
                                    , SearchDirection:=Microsoft.Office.Interop.Excel.XlSearchDirection.xlNext _
                                    , MatchCase:=False _
                                    , SearchFormat:=False).Select()
                            End With
                            Dim select_PartyLed_column As String
                            select_PartyLed_column = Globals.ThisAddIn.Application.Selection.Address
                            select_PartyLed_column = REMOVEALPHA(select_PartyLed_column)
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(select_PartyLed_column & ":" & select_PartyLed_column).Delete()
                            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                        End If

                    Catch ex As Exception

                    End Try

                    ' DB_TrendLines runs first, and the sheet active after it is recorded in
                    ' TrendLine_SheetName before the optional parent and primary group step.
                    DB_TrendLines()
                    TrendLine_SheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                    ' The two status flags are compared as text with "True", so they must hold
                    ' exactly that string, in that case, to trigger Add_ParentAndPrimaryGroup.
                    If DB_Trendline_ParentStatus = "True" Or DB_Trendline_PrimaryGroupStatus = "True" Then
                        Add_ParentAndPrimaryGroup()
                    End If
                Catch ex As Exception
                End Try

            Catch ex As Exception
            End Try

        End If


        EndProgressBar()

        ' The form disposes itself at the end of a completed run, so a new instance is needed to
        ' run it again. The Exit Sub paths above do not reach this line.
        MyBase.Dispose()

    End Sub
#End Region

#End Region
End Class
