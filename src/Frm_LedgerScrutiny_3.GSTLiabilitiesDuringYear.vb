' Builds a GST-liabilities worksheet in the active Excel workbook from Tally voucher exports for
' every ledger in Ary_GSTLiabilities4Ledgers, using the form's grid DGV_DisplayExt as the only
' staging area between the per-ledger XML parsing and the sheet. Each ledger passes through the
' class members Ledger, RequestXML and the local bup in a fixed order: escape the name, build the
' envelope, fetch the response, repair placeholder characters, strip encoded breaks and quotes,
' then parse. After every ledger is read, the two amount columns are reduced to digits and dots.
' The grid then goes either to a "No Records Found" sheet or, through the Windows clipboard, to a
' formatted data sheet named through ListOfSheetNames.
Imports System.IO
Imports System.Text.RegularExpressions
Imports Excel = Microsoft.Office.Interop.Excel
Imports WINCER_PF

Partial Public Class Frm_LedgerScrutiny_3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' For each ledger in Ary_GSTLiabilities4Ledgers, this asks Tally for that ledger's vouchers in
    ''' the chosen date range and adds one grid row per ledger entry. It then copies the grid to a
    ''' new worksheet. A connection error ends the method without writing the data sheet; a ledger
    ''' with an empty response is skipped.
    ''' </summary>
    Private Sub GSTLiabilitiesDuringYear()
        ' Screen redraw and Excel prompts are switched off for the whole run. Inside this method
        ' the outer Catch turns both back on, and the connection-error exit turns back on only
        ' ScreenUpdating.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' A DataGridView that is bound to a data source does not allow Rows.Clear, so the binding
        ' is removed first. Rows.Clear also drops every row left from an earlier run, so this
        ' report starts from an empty grid.
        DGV_DisplayExt.DataSource = Nothing
        DGV_DisplayExt.Rows.Clear()
        Try
            StartProgressBar1()

            Dim bup As String = Nothing
            RequestXML = Nothing
            ' Ledger is a class member, not a local. It is overwritten for each item, and after
            ' the loop it still holds the escaped form of the last ledger requested. Items are
            ' converted with ToString, so any object in the list is accepted.
            For Each Lg As Object In Ary_GSTLiabilities4Ledgers
                ''Check Special Character
                Ledger = Lg.ToString
                ' The ledger name is placed inside CHILDOF in the request XML. "&" must become
                ' "&amp;" or the envelope does not parse. Double quotes are dropped because
                ' CHILDOF wraps the name in quotes. The accented letters are sent as numeric
                ' character references. Each check below runs in turn, so every listed character
                ' found is handled: "A & Â" becomes "A &amp; &#194;".
                If Ledger.Contains("&") Then
                    Try
                        Ledger = Ledger.Replace("&", "&amp;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("""") Then
                    Try
                        Ledger = Ledger.Replace("""", "")
                    Catch ex As Exception

                    End Try
                End If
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
                    Ledger = Ledger
                End If

                Try

                    ' The envelope asks Tally for a collection of type VOUCHERS:LEDGER limited to
                    ' the vouchers of the escaped ledger name, within the two date pickers' range.
                    ' The dates are built as day/month/year with no zero padding and are wrapped
                    ' in quotes inside SVFROMDATE and SVTODATE: a day of 5 and a month of 7 give
                    ' "5/7/" followed by the four-digit year. RequestXML is a member that is set
                    ' just before Response_TallyRequest is called with no arguments, so it must be
                    ' assigned first.
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>Vouchers of Party</ID></HEADER><BODY><DESC><STATICVARIABLES><EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=""Date"">""" & Dtp_StartDate_Ext.Value.Day & "/" & Dtp_StartDate_Ext.Value.Month & "/" & Dtp_StartDate_Ext.Value.Year & """</SVFROMDATE><SVTODATE TYPE=""Date"">""" & Dtp_EndDate_Ext.Value.Day & "/" & Dtp_EndDate_Ext.Value.Month & "/" & Dtp_EndDate_Ext.Value.Year & """</SVTODATE></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No""><TYPE>VOUCHERS:LEDGER</TYPE><CHILDOF>""" & Ledger & """</CHILDOF><FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                    bup = Nothing
                    ' An exception from this call is caught by the Catch of the enclosing Try and
                    ' is reported as a Tally connection error. A Nothing result does not throw
                    ' here; it is carried on to the empty-response check further down.
                    bup = Response_TallyRequest()
                    Try
                        ' For example, a ledger "Ĉ Traders" was sent as "&#264; Traders". A reply
                        ' holding "? Traders" becomes "Ĉ Traders", and any other "?" in the reply
                        ' also becomes "Ĉ". If the name has both "Â" and "â", only the "Â" branch
                        ' runs.
                        If Ledger.Contains("&#194;") Then
                            Try
                                ' Each Replace sits in its own Try, so a Nothing response makes
                                ' both calls fail quietly and bup stays Nothing for the skip check
                                ' below.
                                bup = bup.Replace("?", "Â")
                            Catch ex As Exception

                            End Try
                            Try
                                bup = bup.Replace("�", "Â")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#264;") Then
                            Try
                                bup = bup.Replace("?", "Ĉ")
                            Catch ex As Exception

                            End Try
                            Try
                                bup = bup.Replace("�", "Ĉ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#202;") Then
                            Try
                                bup = bup.Replace("?", "Ê")
                            Catch ex As Exception

                            End Try
                            Try
                                bup = bup.Replace("�", "Ê")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#284;") Then
                            Try
                                bup = bup.Replace("?", "Ĝ")
                            Catch ex As Exception

                            End Try
                            Try
                                bup = bup.Replace("�", "Ĝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#292;") Then
                            Try
                                bup = bup.Replace("?", "Ĥ")
                            Catch ex As Exception

                            End Try
                            Try
                                bup = bup.Replace("�", "Ĥ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#206;") Then
                            Try
                                bup = bup.Replace("?", "Î")
                            Catch ex As Exception

                            End Try
                            Try
                                bup = bup.Replace("�", "Î")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#308;") Then
                            Try
                                bup = bup.Replace("?", "Ĵ")
                            Catch ex As Exception

                            End Try
                            Try
                                bup = bup.Replace("�", "Ĵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#212;") Then
                            Try
                                bup = bup.Replace("?", "Ô")
                            Catch ex As Exception

                            End Try
                            Try
                                bup = bup.Replace("�", "Ô")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#348;") Then
                            Try
                                bup = bup.Replace("?", "Ŝ")
                            Catch ex As Exception

                            End Try
                            Try
                                bup = bup.Replace("�", "Ŝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#219;") Then
                            Try
                                bup = bup.Replace("?", "Û")
                            Catch ex As Exception

                            End Try
                            Try
                                bup = bup.Replace("�", "Û")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#372;") Then
                            Try
                                bup = bup.Replace("?", "Ŵ")
                            Catch ex As Exception

                            End Try
                            Try
                                bup = bup.Replace("�", "Ŵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#374;") Then
                            Try
                                bup = bup.Replace("?", "Ŷ")
                            Catch ex As Exception

                            End Try
                            Try
                                bup = bup.Replace("�", "Ŷ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#7824;") Then
                            Try
                                bup = bup.Replace("?", "Ẑ")
                            Catch ex As Exception

                            End Try
                            Try
                                bup = bup.Replace("�", "Ẑ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#226;") Then
                            Try
                                bup = bup.Replace("?", "â")
                            Catch ex As Exception

                            End Try
                            Try
                                bup = bup.Replace("�", "â")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#265;") Then
                            Try
                                bup = bup.Replace("?", "ĉ")
                            Catch ex As Exception

                            End Try
                            Try
                                bup = bup.Replace("�", "ĉ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#234;") Then
                            Try
                                bup = bup.Replace("?", "ê")
                            Catch ex As Exception

                            End Try
                            Try
                                bup = bup.Replace("�", "ê")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#285;") Then
                            Try
                                bup = bup.Replace("?", "ĝ")
                            Catch ex As Exception

                            End Try
                            Try
                                bup = bup.Replace("�", "ĝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#293;") Then
                            Try
                                bup = bup.Replace("?", "ĥ")
                            Catch ex As Exception

                            End Try
                            Try
                                bup = bup.Replace("�", "ĥ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#238;") Then
                            Try
                                bup = bup.Replace("?", "î")
                            Catch ex As Exception

                            End Try
                            Try
                                bup = bup.Replace("�", "î")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#309;") Then
                            Try
                                bup = bup.Replace("?", "ĵ")
                            Catch ex As Exception

                            End Try
                            Try
                                bup = bup.Replace("�", "ĵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#244;") Then
                            Try
                                bup = bup.Replace("?", "ô")
                            Catch ex As Exception

                            End Try
                            Try
                                bup = bup.Replace("�", "ô")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#349;") Then
                            Try
                                bup = bup.Replace("?", "ŝ")
                            Catch ex As Exception

                            End Try
                            Try
                                bup = bup.Replace("�", "ŝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#251;") Then
                            Try
                                bup = bup.Replace("?", "û")
                            Catch ex As Exception

                            End Try
                            Try
                                bup = bup.Replace("�", "û")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#373;") Then
                            Try
                                bup = bup.Replace("?", "ŵ")
                            Catch ex As Exception

                            End Try
                            Try
                                bup = bup.Replace("�", "ŵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#375;") Then
                            Try
                                bup = bup.Replace("?", "ŷ")
                            Catch ex As Exception

                            End Try
                            Try
                                bup = bup.Replace("�", "ŷ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#7825;") Then
                            Try
                                bup = bup.Replace("?", "ẑ")
                            Catch ex As Exception

                            End Try
                            Try
                                bup = bup.Replace("�", "ẑ")
                            Catch ex As Exception

                            End Try
                        Else
                            bup = bup.Replace("?", "")
                        End If
                    Catch ex As Exception

                    End Try

                    Try
                        ' Any exception from HttpReplace is caught here, so it cannot reach the
                        ' Catch below and be reported as a Tally connection error.
                        HttpReplace()
                    Catch ex As Exception

                    End Try


                Catch ex As Exception
                    ' This exits the whole method, not only the current ledger. Rows already added
                    ' for earlier ledgers stay in the grid, and no worksheet is added.
                    EndProgressBar()
                    MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub

                End Try
                Try
                    ' This call runs for every ledger that got past the request block, including a
                    ' ledger whose response is skipped by the check below. Its failures are
                    ' ignored as well.
                    HttpReplace()
                Catch ex As Exception

                End Try
                EndProgressBar()

                ' The message shows the ledger name in its escaped form; for example, "A &amp; B".
                Call processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")

                ' In VB a String compared with Nothing is also equal to "". So an empty response
                ' skips this ledger, like a missing one, and the next ledger is requested.
                If bup = Nothing Then
                    ' The indicator shown for this ledger is closed before moving on, so a skipped
                    ' ledger adds no rows and leaves no message open.
                    EndProgressBar()
                    Continue For
                Else

                    Try
                        Dim input As String = bup
                        ' This removes encoded CR+LF, LF and CR character references and the
                        ' &quot; entity from the raw text before it is parsed. The paired form is
                        ' listed first, so "A&#13;&#10;B" loses the pair in one match and becomes
                        ' "AB". Because &quot; is removed, double quotes inside any value vanish
                        ' from the parsed text as well.
                        Dim pattern As String = "&#13;&#10;|&#10;|&#13;|&quot;"
                        ' A new compiled Regex is built for each ledger's response; a failure
                        ' anywhere in this block leaves bup as it was.
                        Dim regEx As Regex = New Regex(pattern, RegexOptions.Compiled)
                        Dim result As String = regEx.Replace(input, "")
                        bup = result
                    Catch ex As Exception

                    End Try

                    Try
                        ' Chr(5) is a control character that XML 1.0 does not allow in content.
                        ' Each one is turned into a space so that the Load call below does not
                        ' reject the document.
                        bup = bup.Replace(Chr(5), " ")
                    Catch ex As Exception

                    End Try
                    Try
                        Dim itemDoc As System.Xml.XmlDocument
                        itemDoc = New System.Xml.XmlDocument()
                        ' With no resolver, Load does not fetch external DTDs or entities named in
                        ' the response; it works only from the text in bup.
                        itemDoc.XmlResolver = Nothing

                        Try
                            ' The response is parsed straight from memory first. Only if that
                            ' throws does the Catch call GetNewXMLFile and read the XML from the
                            ' file under pfFolderPath. If that second load also throws, the Catch
                            ' of the enclosing Try ends the processing of this ledger's vouchers.
                            itemDoc.Load(New IO.StringReader(bup))
                        Catch ex As Exception
                            GetNewXMLFile(bup)
                            ' The file read here is deleted near the end of the method once the
                            ' data sheet is built, so a later run never reads a stale copy left by
                            ' this run.
                            itemDoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                        End Try
                        ''Extension of XML Feed in Nodelist
                        Dim nodelist1 As System.Xml.XmlNodeList
                        ' The absolute XPath only matches VOUCHER elements at
                        ' ENVELOPE/BODY/DATA/COLLECTION. A reply with a different root gives an
                        ' empty list, and this ledger adds no rows.
                        nodelist1 = itemDoc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")
                        For Each node1 As Xml.XmlNode In nodelist1
                            Dim Date1 As String = "", VoucherType As String = "", VoucherNo As String = ""
                            Dim New_Date As String = Nothing
                            ' The three reads run in order inside one Try. A missing DATE leaves
                            ' all three values empty, and a missing VOUCHERTYPENAME leaves
                            ' VoucherNo empty even if VOUCHERNUMBER exists, because InnerText on a
                            ' Nothing node throws before the later lines run.
                            Try
                                Date1 = node1.SelectSingleNode("DATE").InnerText
                                VoucherType = node1.SelectSingleNode("VOUCHERTYPENAME").InnerText
                                VoucherNo = node1.SelectSingleNode("VOUCHERNUMBER").InnerText
                            Catch ex As Exception

                            End Try
                            Try
                                ' DATE is read as YYYYMMDD. The CDate call only checks that
                                ' "DD/MM/YYYY" parses; its result is overwritten at once by "DD
                                ' <month name> YYYY", with the month name from getMonthName. An
                                ' empty DATE leaves New_Date as Nothing, so column 0 of the row
                                ' stays blank.
                                If Date1 IsNot Nothing AndAlso Not Date1 = "" Then
                                    New_Date = CDate(Date1.Substring(6, 2) & "/" & Date1.Substring(4, 2) & "/" & Date1.Substring(0, 4))
                                    New_Date = Date1.Substring(6, 2) & " " & getMonthName(Date1.Substring(4, 2)) & " " & Date1.Substring(0, 4)
                                End If
                            Catch ex As Exception
                                ' When CDate throws, the same display text is still built, so an
                                ' unparsable date is shown rather than dropped. A DATE shorter
                                ' than eight characters makes this Substring throw too; that
                                ' exception ends this ledger's remaining vouchers at the outer
                                ' Catch.
                                New_Date = Date1.Substring(6, 2) & " " & getMonthName(Date1.Substring(4, 2)) & " " & Date1.Substring(0, 4)
                            End Try
                            ' Setting ColumnCount to 6 on the unbound grid makes sure cells 0 to 5
                            ' exist before the new row is filled. It is repeated before every
                            ' Rows.Add and has no further effect once the grid already has six
                            ' columns.
                            Try
                                DGV_DisplayExt.Refresh()
                                DGV_DisplayExt.ColumnCount = 6
                            Catch ex As Exception

                            End Try
                            ' One row is opened per voucher here. Date, voucher type and number go
                            ' in cells 0, 2 and 3, and the first ledger entry found below fills
                            ' cells 1, 4 and 5 of this same row.
                            DGV_DisplayExt.Rows.Add()
                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = New_Date
                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VoucherType
                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VoucherNo
                            Dim NodeList2 As System.Xml.XmlNodeList
                            ' The entries of a voucher are read from three lists in turn:
                            ' LEDGERENTRIES.LIST, ALLLEDGERENTRIES.LIST and
                            ' ACCOUNTINGALLOCATIONS.LIST under ALLINVENTORYENTRIES.LIST.
                            NodeList2 = node1.SelectNodes("LEDGERENTRIES.LIST")
                            ' Count1 is shared by all three lists of this voucher. Only the very
                            ' first entry found in any of them fills the row opened above, and
                            ' every later entry adds its own row. For example, one LEDGERENTRIES
                            ' entry plus two ALLLEDGERENTRIES entries give three rows, all with
                            ' the same date, type and number. A voucher with no entries keeps one
                            ' row with cells 1, 4 and 5 empty.
                            Dim Count1 As Integer = 0
                            For Each node2 As Xml.XmlNode In NodeList2
                                If Count1 = 0 Then
                                    Dim LName As String = "", Amount As String = ""
                                    ' A missing LEDGERNAME leaves both values empty, and a missing
                                    ' AMOUNT leaves only Amount empty. An empty Amount falls to
                                    ' the Else branch and writes an empty cell 5.
                                    Try
                                        LName = node2.SelectSingleNode("LEDGERNAME").InnerText
                                        Amount = node2.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LName
                                    ' The sign of AMOUNT decides the column: any "-" sends the
                                    ' value to cell 4 and no "-" sends it to cell 5. Either way
                                    ' the minus sign and the currency text are removed, so both
                                    ' columns hold unsigned figures.
                                    If Amount.Contains("-") Then
                                        If Amount.Contains("=") Then
                                            ' When the amount text carries an "=", only the part
                                            ' after the first "=" is kept (Ary(1)); any part after
                                            ' a second "=" is dropped. For example, "X=-₹ 850.00"
                                            ' splits into "X" and "-₹ 850.00", and removing "-₹ "
                                            ' leaves "850.00".
                                            Dim Ary() As String = Amount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Ary(1).Replace("-₹ ", "")
                                        Else
                                            ' A plain negative amount such as "-1500.00" has every
                                            ' "-" removed and becomes "1500.00".
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount.Replace("-", "")
                                        End If

                                    Else
                                        If Amount.Contains("=") Then
                                            Dim Ary() As String = Amount.Split("=")
                                            ' The positive form strips " ₹ " including the leading
                                            ' space, so "X= ₹ 850.00" gives "850.00". A rupee sign
                                            ' without that exact spacing stays here and is removed
                                            ' later by the digit-only cleanup.
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Ary(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount
                                        End If
                                    End If
                                Else
                                    ' A second or later entry of the voucher starts a new row and
                                    ' repeats the voucher's date, type and number, so each row
                                    ' stands alone once pasted into Excel.
                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 6
                                    Catch ex As Exception

                                    End Try
                                    DGV_DisplayExt.Rows.Add()
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = New_Date
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VoucherType
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VoucherNo
                                    Dim LName As String = "", Amount As String = ""
                                    Try
                                        LName = node2.SelectSingleNode("LEDGERNAME").InnerText
                                        Amount = node2.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LName
                                    If Amount.Contains("-") Then
                                        If Amount.Contains("=") Then
                                            Dim Ary() As String = Amount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Ary(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount.Replace("-", "")
                                        End If

                                    Else
                                        If Amount.Contains("=") Then
                                            Dim Ary() As String = Amount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Ary(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount
                                        End If
                                    End If
                                End If
                                Count1 = Count1 + 1
                            Next
                            ''Extensions of XML Feed in Nodelist
                            Try
                                ' A failure in this list stops only the rest of this list for the
                                ' current voucher; the inventory allocations below are still read,
                                ' and Count1 keeps its value.
                                Dim NodeList4 As System.Xml.XmlNodeList
                                NodeList4 = node1.SelectNodes("ALLLEDGERENTRIES.LIST")
                                For Each node3 As Xml.XmlNode In NodeList4
                                    ' Count1 can still be 0 here only when the voucher had no
                                    ' LEDGERENTRIES.LIST entries. In that case the first
                                    ' ALLLEDGERENTRIES.LIST entry fills the voucher's first row
                                    ' instead of adding a new one.
                                    If Count1 = 0 Then
                                        Dim LName As String = "", Amount As String = ""
                                        Try
                                            LName = node3.SelectSingleNode("LEDGERNAME").InnerText
                                            Amount = node3.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception

                                        End Try
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LName
                                        If Amount.Contains("-") Then
                                            If Amount.Contains("=") Then
                                                Dim Ary() As String = Amount.Split("=")
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Ary(1).Replace("-₹ ", "")
                                            Else
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount.Replace("-", "")
                                            End If

                                        Else
                                            If Amount.Contains("=") Then
                                                Dim Ary() As String = Amount.Split("=")
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Ary(1).Replace(" ₹ ", "")
                                            Else
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount
                                            End If
                                        End If
                                    Else
                                        Try
                                            DGV_DisplayExt.Refresh()
                                            DGV_DisplayExt.ColumnCount = 6
                                        Catch ex As Exception

                                        End Try
                                        DGV_DisplayExt.Rows.Add()
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = New_Date
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VoucherType
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VoucherNo
                                        Dim LName As String = "", Amount As String = ""
                                        Try
                                            LName = node3.SelectSingleNode("LEDGERNAME").InnerText
                                            Amount = node3.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception

                                        End Try
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LName
                                        If Amount.Contains("-") Then
                                            If Amount.Contains("=") Then
                                                Dim Ary() As String = Amount.Split("=")
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Ary(1).Replace("-₹ ", "")
                                            Else
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount.Replace("-", "")
                                            End If

                                        Else
                                            If Amount.Contains("=") Then
                                                Dim Ary() As String = Amount.Split("=")
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Ary(1).Replace(" ₹ ", "")
                                            Else
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount
                                            End If
                                        End If
                                    End If
                                    Count1 = Count1 + 1
                                Next
                            Catch ex As Exception

                            End Try
                            Try
                                Dim NodeList3 As System.Xml.XmlNodeList
                                ' Ledger amounts carried inside inventory entries are read from
                                ' their accounting allocations, with the same one-row-per-entry
                                ' rule as the two lists above.
                                NodeList3 = node1.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                                For Each node4 As Xml.XmlNode In NodeList3
                                    ' Count1 is 0 here only when both earlier lists were empty for
                                    ' this voucher.
                                    If Count1 = 0 Then
                                        Dim LName As String = "", Amount As String = ""
                                        Try
                                            LName = node4.SelectSingleNode("LEDGERNAME").InnerText
                                            Amount = node4.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception

                                        End Try
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LName
                                        If Amount.Contains("-") Then
                                            If Amount.Contains("=") Then
                                                Dim Ary() As String = Amount.Split("=")
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Ary(1).Replace("-₹ ", "")
                                            Else
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount.Replace("-", "")
                                            End If

                                        Else
                                            If Amount.Contains("=") Then
                                                Dim Ary() As String = Amount.Split("=")
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Ary(1).Replace(" ₹ ", "")
                                            Else
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount
                                            End If
                                        End If
                                    Else
                                        Try
                                            DGV_DisplayExt.Refresh()
                                            DGV_DisplayExt.ColumnCount = 6
                                        Catch ex As Exception

                                        End Try
                                        DGV_DisplayExt.Rows.Add()
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = New_Date
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VoucherType
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VoucherNo
                                        Dim LName As String = "", Amount As String = ""
                                        Try
                                            LName = node4.SelectSingleNode("LEDGERNAME").InnerText
                                            Amount = node4.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception

                                        End Try
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LName
                                        If Amount.Contains("-") Then
                                            If Amount.Contains("=") Then
                                                Dim Ary() As String = Amount.Split("=")
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Ary(1).Replace("-₹ ", "")
                                            Else
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount.Replace("-", "")
                                            End If

                                        Else
                                            If Amount.Contains("=") Then
                                                Dim Ary() As String = Amount.Split("=")
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Ary(1).Replace(" ₹ ", "")
                                            Else
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount
                                            End If
                                        End If
                                    End If
                                    Count1 = Count1 + 1
                                Next
                            Catch ex As Exception

                            End Try
                        Next
                    Catch ex As Exception

                    End Try
                End If
            Next

            ' Once all ledgers are read, the two amount cells of every row are cut down to digits
            ' and dots. For example, "1,50,000.00" becomes "150000.00" and "₹850" becomes "850".
            ' An exception in this loop stops the cleanup for the remaining rows without any
            ' message.
            Dim i As Integer
            Try
                For i = 0 To DGV_DisplayExt.Rows.Count - 1
                    If DGV_DisplayExt.Rows(i).Cells(4).Value IsNot Nothing Then
                        ' Cell 4 first has every "-" removed and is converted to text; the
                        ' character filter below would remove it anyway.
                        DGV_DisplayExt.Rows(i).Cells(4).Value = DGV_DisplayExt.Rows(i).Cells(4).Value.ToString.Replace("-", "")
                        Dim txt As String = DGV_DisplayExt.Rows(i).Cells(4).Value
                        ' In VB an empty String also equals Nothing, so an empty cell skips the
                        ' filter and is written back unchanged.
                        If Not txt = Nothing Then
                            ' For Each walks the string txt held when the loop began, so
                            ' reassigning txt inside the loop does not change which characters are
                            ' visited. Each Replace removes every copy of that character at once.
                            For Each c As Char In txt
                                If c = "."c OrElse (c >= "0"c AndAlso c <= "9"c) Then

                                Else
                                    txt = txt.Replace(c, String.Empty)
                                End If
                            Next
                        End If
                        DGV_DisplayExt.Rows(i).Cells(4).Value = txt

                    End If
                    ' Cell 5 gets the same digit-and-dot filter, so any sign still present in it
                    ' is removed too.
                    If DGV_DisplayExt.Rows(i).Cells(5).Value IsNot Nothing Then
                        Dim txt As String = DGV_DisplayExt.Rows(i).Cells(5).Value
                        If Not txt = Nothing Then
                            For Each c As Char In txt
                                If c = "."c OrElse (c >= "0"c AndAlso c <= "9"c) Then

                                Else
                                    txt = txt.Replace(c, String.Empty)
                                End If
                            Next
                        End If
                        DGV_DisplayExt.Rows(i).Cells(5).Value = txt
                    End If
                Next i
            Catch ex As Exception

            End Try
            ' Right alignment is applied only to the amount columns in the grid; the worksheet
            ' gets its own alignment further down.
            DGV_DisplayExt.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_DisplayExt.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            ' GFName is set before the empty check, so it holds this report's name on both the
            ' no-records path and the data path.
            GFName = "GSTLiabilitiesDuringYear"
            ' An empty grid still produces a sheet, with a single "No Records Found" line, so the
            ' user can see that the report ran.
            If DGV_DisplayExt.RowCount = 0 Then
                EndProgressBar()
                Try
                    ' The sheet is added after the currently active sheet, and Excel makes a newly
                    ' added worksheet the active one. Every following ActiveSheet call therefore
                    ' refers to this new sheet.
                    Dim sh As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                    Dim ShName As String = "GSTLiabilitiesDuringYear"
                    Try
                        ' ListOfSheetNames supplies the name used for the new sheet. If it or the
                        ' rename throws, the sheet keeps the name Excel gave it.
                        SheetFileName = ListOfSheetNames(ShName)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
                    Catch ex As Exception

                    End Try
                    ' The whole grid of the new sheet is selected and cleared. Because the
                    ' selection is still the full sheet, the Bold line below applies to every
                    ' cell, not only A1.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True

                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()

                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                Catch ex As Exception

                End Try
                ' This returns at once, so the EmpRow and AutoFilter steps after the outer Try do
                ' not run for an empty result.
                Exit Sub
            End If
            ' The data sheet is added after the active sheet in the same way and becomes the
            ' active sheet for all the formatting below.
            Dim sh1 As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

            Dim Ment As String = "GSTLiabilitiesDuringYear"
            Try
                SheetFileName = ListOfSheetNames(Ment)
                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
            Catch ex As Exception

            End Try

            Try
                ' Delimiters runs before the header and the paste are written; any failure in it
                ' is ignored.
                Delimiters()
            Catch ex As Exception

            End Try

            ' Row 1 gets one header per grid column, in grid order. The six grid cells map to
            ' columns A to F: date, ledger name, voucher type, voucher number, then the two amount
            ' columns.
            For k1 As Integer = 0 To DGV_DisplayExt.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, k1 + 1) = DGV_DisplayExt.Columns(k1).HeaderText.ToString
            Next

            Dim xlSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            With xlSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True
                'Copy Tally LedgerList to Excel
                DGV_DisplayExt.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_DisplayExt.SelectAll()
                Dim Dgv_Paste As String = TryCast(DGV_DisplayExt.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                System.Windows.Forms.Clipboard.SetText(Dgv_Paste, System.Windows.Forms.TextDataFormat.UnicodeText)
                ' Pasting at A3 leaves row 2 empty between the headers and the data; row 2 is then
                ' used as the split point when the panes are frozen.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A3").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Paste()
            End With
            ' xlSheet is not used after this call; all later steps reach the sheet again through
            ' ActiveSheet.
            releaseObject1(xlSheet)
            With Globals.ThisAddIn.Application.ActiveSheet
                .Tab.ColorIndex = 33
                .columns.autofit
                .UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                .UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                ' Column A is set to left here, but the block further down sets it to right
                ' alignment, which is the setting that remains.
                .Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                ' With row 2 selected, FreezePanes fixes everything above it, so header row 1
                ' stays visible while scrolling.
                .Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                .cells(1, 1).select
                ' The header row is centred and bold after the used range was set to left and top.
                ' The second Autofit below then sizes the columns to the bold headers.
                With .Cells(1, 1).Entirerow
                    .VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                    .HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                    .font.bold = True
                End With
                .columns.autofit
            End With

            Dim j1 As Object
            With Globals.ThisAddIn.Application.ActiveSheet
                ' Each used column that autofit made wider than 80 is cut back to 80 and set to
                ' wrap its text. A column autofitted to 120 ends at 80 with wrapped lines, and
                ' columns at 80 or narrower are left as they are.
                For j1 = 0 To .UsedRange.columns.count - 1
                    With .cells(1, j1 + 1)
                        .entirecolumn.select
                        If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                            Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                            With Globals.ThisAddIn.Application.ActiveSheet.cells(1, j1 + 1)
                                .entirecolumn.WrapText = True
                            End With
                        End If
                    End With
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, j1 + 1).select
                Next
            End With

            Try
                ' Selecting A2 and then its entire column right-aligns column A, the date column,
                ' replacing the left alignment set earlier. Columns D, E and F (voucher number and
                ' the two amounts) follow; Application.Cells refers to the active sheet.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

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
                ' The built-in "Comma" style is applied to E:F, the two amount columns that the
                ' cleanup loop reduced to digits and dots.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            EndProgressBar()

            Try
                ' This removes the file that the XML load fallback may have read, so it does not
                ' outlive the run; a missing file or a failed delete is ignored.
                If File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try

            ' FreezeHeaderRow runs outside any local Try, so an exception from it lands in the
            ' outer Catch; HormoniseColName failures are ignored.
            FreezeHeaderRow()
            Try
                HormoniseColName()
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

        Catch ex As Exception
            ' Any uncaught failure in the steps above comes here. Both Excel flags are turned back
            ' on, and control then continues to the EmpRow and AutoFilter steps below.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
        Try
            ' EmpRow runs after both the success path and the outer Catch, but not after either
            ' early Exit Sub.
            EmpRow()
        Catch ex As Exception

        End Try
        Try
            Globals.ThisAddIn.Application.Range("A1").Select()
            ' Range.AutoFilter with no arguments toggles the filter arrows on the region around
            ' A1, so calling it on a sheet that already has them turns them off.
            Globals.ThisAddIn.Application.Selection.AutoFilter
        Catch ex As Exception

        End Try
    End Sub

End Class
