' For each ledger in Ary_SuspenseAccountLedgers, the method builds an XML export request for that
' ledger's vouchers between the two date pickers, fetches the reply through
' GlobalVariable1.Response_TallyRequest, repairs the reply text and parses every VOUCHER element
' into rows of DGV_DisplayExt. Grid rows build up across all ledgers, and a voucher gets one row
' per ledger entry found in three entry lists. After the loop, the amount cells are cut down to
' digits and dots. The grid is then copied through the clipboard into a new worksheet placed after
' the active sheet of the active Excel workbook, or a "No Records Found" sheet is made when no row
' was added. The shared Ledger field and GlobalVariable1.RequestXML are rewritten on every pass,
' and RequestXML is always set before Response_TallyRequest is called.
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop
Imports Word = Microsoft.Office.Interop.Word
Imports System.IO
Imports System.Xml
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Linq.Enumerable
Imports System.Linq
Imports System.Text.RegularExpressions
Partial Public Class Frm_LedgerScrutiny_3
    Inherits System.Windows.Forms.Form

#Region "Vouchers Having Suspense Account"
    Private Sub VouchersHavingSuspenseAccount()
        ' Both Excel flags stay off for the whole run. The outer Catch turns both back on if the
        ' main Try throws. The connection-error return turns back on ScreenUpdating only.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' DataSource is cleared first because Rows.Clear throws on a data-bound DataGridView. The
        ' grid also starts empty, so rows from an earlier run can't mix into this report.
        DGV_DisplayExt.DataSource = Nothing
        DGV_DisplayExt.Rows.Clear()

        Try
            ' EndProgressBar is called again after every ledger's request and on each exit path,
            ' so the bar covers the request phase rather than the whole run.
            GlobalVariable1.StartProgressBar1()
            Dim s4 As String = Nothing
            ' The request text is placed in this shared field just before each
            ' Response_TallyRequest call, and no argument is passed to that call.
            GlobalVariable1.RequestXML = Nothing
            Dim d As Object

            ' Ledger is a class field, not a local, so after the loop it keeps the escaped name of
            ' the last ledger. The grid is not cleared between passes, so every ledger's vouchers
            ' end up on a single sheet.
            For Each d In Ary_SuspenseAccountLedgers
                Ledger = d.ToString
                ' Each check below runs in turn, so every listed character found is escaped. The
                ' escaped form is what goes into CHILDOF, and it later selects the repair applied
                ' to the reply.
                If Ledger.Contains("&") Then
                    Try
                        ' & has to be escaped first. If it came after the accented characters, the
                        ' & of a reference such as &#194; would be escaped again into &amp;#194;.
                        ' Example: "A & B" becomes "A &amp; B".
                        Ledger = Ledger.Replace("&", "&amp;")
                    Catch ex As Exception
                    End Try

                End If
                If Ledger.Contains("""") Then
                    Try
                        ' Quotes are removed, not escaped, because the name is later wrapped in
                        ' literal double quotes inside CHILDOF. Example: My "X" Ledger becomes My
                        ' X Ledger.
                        Ledger = Ledger.Replace("""", "")
                    Catch ex As Exception
                    End Try
                End If
                If Ledger.Contains("Â") Then
                    Try
                        ' Each accented letter becomes a decimal numeric character reference, e.g.
                        ' Â becomes &#194;. When a name holds several listed letters, all of them
                        ' are converted.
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
                        ' The same decimal form is used for characters outside Latin-1, so Ẑ
                        ' becomes &#7824;.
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
                    ' The date pickers give day/month/year with no zero padding and no time part,
                    ' wrapped in quotes inside the element; day 5 of month 3 gives "5/3/" followed
                    ' by the year. CHILDOF holds the escaped, quoted ledger name, and FETCH lists
                    ' the voucher fields to return. An exception while building this string goes
                    ' to the Catch below.
                    GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>Vouchers of Party</ID></HEADER><BODY><DESC><STATICVARIABLES><EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=""Date"">""" & Dtp_StartDate_Ext.Value.Day & "/" & Dtp_StartDate_Ext.Value.Month & "/" & Dtp_StartDate_Ext.Value.Year & """</SVFROMDATE><SVTODATE TYPE=""Date"">""" & Dtp_EndDate_Ext.Value.Day & "/" & Dtp_EndDate_Ext.Value.Month & "/" & Dtp_EndDate_Ext.Value.Year & """</SVTODATE></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No""><TYPE>VOUCHERS:LEDGER</TYPE><CHILDOF>" & """" & Ledger & """" & "</CHILDOF><FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                    s4 = Nothing
                    ' s4 is cleared first, so a reply from the previous ledger can never be
                    ' carried into this one.
                    s4 = GlobalVariable1.Response_TallyRequest()
                    Try
                        ' Only the first matching reference in this If/ElseIf order chooses the
                        ' repair. Every "?" and every U+FFFD replacement character anywhere in the
                        ' reply then becomes that one letter. Example: for "Ôffice" (sent as
                        ' "&#212;ffice"), every "?" in the reply becomes "Ô". A name with two
                        ' different listed letters is repaired only with the earlier one in this
                        ' list.
                        If Ledger.Contains("&#194;") = True Then
                            Try : s4 = s4.Replace("?", "Â") : Catch ex As Exception : End Try
                            Try : s4 = s4.Replace("�", "Â") : Catch ex As Exception : End Try
                        ElseIf Ledger.Contains("&#264;") = True Then
                            Try : s4 = s4.Replace("?", "Ĉ") : Catch ex As Exception : End Try
                            Try : s4 = s4.Replace("�", "Ĉ") : Catch ex As Exception : End Try
                        ElseIf Ledger.Contains("&#202;") = True Then
                            Try : s4 = s4.Replace("?", "Ê") : Catch ex As Exception : End Try
                            Try : s4 = s4.Replace("�", "Ê") : Catch ex As Exception : End Try
                        ElseIf Ledger.Contains("&#284;") = True Then
                            Try : s4 = s4.Replace("?", "Ĝ") : Catch ex As Exception : End Try
                            Try : s4 = s4.Replace("�", "Ĝ") : Catch ex As Exception : End Try
                        ElseIf Ledger.Contains("&#292;") = True Then
                            Try : s4 = s4.Replace("?", "Ĥ") : Catch ex As Exception : End Try
                            Try : s4 = s4.Replace("�", "Ĥ") : Catch ex As Exception : End Try
                        ElseIf Ledger.Contains("&#206;") = True Then
                            Try : s4 = s4.Replace("?", "Î") : Catch ex As Exception : End Try
                            Try : s4 = s4.Replace("�", "Î") : Catch ex As Exception : End Try
                        ElseIf Ledger.Contains("&#308;") = True Then
                            Try : s4 = s4.Replace("?", "Ĵ") : Catch ex As Exception : End Try
                            Try : s4 = s4.Replace("�", "Ĵ") : Catch ex As Exception : End Try
                        ElseIf Ledger.Contains("&#212;") = True Then
                            Try : s4 = s4.Replace("?", "Ô") : Catch ex As Exception : End Try
                            Try : s4 = s4.Replace("�", "Ô") : Catch ex As Exception : End Try
                        ElseIf Ledger.Contains("&#348;") = True Then
                            Try : s4 = s4.Replace("?", "Ŝ") : Catch ex As Exception : End Try
                            Try : s4 = s4.Replace("�", "Ŝ") : Catch ex As Exception : End Try
                        ElseIf Ledger.Contains("&#219;") = True Then
                            Try : s4 = s4.Replace("?", "Û") : Catch ex As Exception : End Try
                            Try : s4 = s4.Replace("�", "Û") : Catch ex As Exception : End Try
                        ElseIf Ledger.Contains("&#372;") = True Then
                            Try : s4 = s4.Replace("?", "Ŵ") : Catch ex As Exception : End Try
                            Try : s4 = s4.Replace("�", "Ŵ") : Catch ex As Exception : End Try
                        ElseIf Ledger.Contains("&#374;") = True Then
                            Try : s4 = s4.Replace("?", "Ŷ") : Catch ex As Exception : End Try
                            Try : s4 = s4.Replace("�", "Ŷ") : Catch ex As Exception : End Try
                        ElseIf Ledger.Contains("&#7824;") = True Then
                            Try : s4 = s4.Replace("?", "Ẑ") : Catch ex As Exception : End Try
                            Try : s4 = s4.Replace("�", "Ẑ") : Catch ex As Exception : End Try
                        ElseIf Ledger.Contains("&#226;") = True Then
                            Try : s4 = s4.Replace("?", "â") : Catch ex As Exception : End Try
                            Try : s4 = s4.Replace("�", "â") : Catch ex As Exception : End Try
                        ElseIf Ledger.Contains("&#265;") = True Then
                            Try : s4 = s4.Replace("?", "ĉ") : Catch ex As Exception : End Try
                            Try : s4 = s4.Replace("�", "ĉ") : Catch ex As Exception : End Try
                        ElseIf Ledger.Contains("&#234;") = True Then
                            Try : s4 = s4.Replace("?", "ê") : Catch ex As Exception : End Try
                            Try : s4 = s4.Replace("�", "ê") : Catch ex As Exception : End Try
                        ElseIf Ledger.Contains("&#285;") = True Then
                            Try : s4 = s4.Replace("?", "ĝ") : Catch ex As Exception : End Try
                            Try : s4 = s4.Replace("�", "ĝ") : Catch ex As Exception : End Try
                        ElseIf Ledger.Contains("&#293;") = True Then
                            Try : s4 = s4.Replace("?", "ĥ") : Catch ex As Exception : End Try
                            Try : s4 = s4.Replace("�", "ĥ") : Catch ex As Exception : End Try
                        ElseIf Ledger.Contains("&#238;") = True Then
                            Try : s4 = s4.Replace("?", "î") : Catch ex As Exception : End Try
                            Try : s4 = s4.Replace("�", "î") : Catch ex As Exception : End Try
                        ElseIf Ledger.Contains("&#309;") = True Then
                            Try : s4 = s4.Replace("?", "ĵ") : Catch ex As Exception : End Try
                            Try : s4 = s4.Replace("�", "ĵ") : Catch ex As Exception : End Try
                        ElseIf Ledger.Contains("&#244;") = True Then
                            Try : s4 = s4.Replace("?", "ô") : Catch ex As Exception : End Try
                            Try : s4 = s4.Replace("�", "ô") : Catch ex As Exception : End Try
                        ElseIf Ledger.Contains("&#349;") = True Then
                            Try : s4 = s4.Replace("?", "ŝ") : Catch ex As Exception : End Try
                            Try : s4 = s4.Replace("�", "ŝ") : Catch ex As Exception : End Try
                        ElseIf Ledger.Contains("&#251;") = True Then
                            Try : s4 = s4.Replace("?", "û") : Catch ex As Exception : End Try
                            Try : s4 = s4.Replace("�", "û") : Catch ex As Exception : End Try
                        ElseIf Ledger.Contains("&#373;") = True Then
                            Try : s4 = s4.Replace("?", "ŵ") : Catch ex As Exception : End Try
                            Try : s4 = s4.Replace("�", "ŵ") : Catch ex As Exception : End Try
                        ElseIf Ledger.Contains("&#375;") = True Then
                            Try : s4 = s4.Replace("?", "ŷ") : Catch ex As Exception : End Try
                            Try : s4 = s4.Replace("�", "ŷ") : Catch ex As Exception : End Try
                        ElseIf Ledger.Contains("&#7825;") = True Then
                            Try : s4 = s4.Replace("?", "ẑ") : Catch ex As Exception : End Try
                            Try : s4 = s4.Replace("�", "ẑ") : Catch ex As Exception : End Try
                        Else
                            ' With no listed letter in the name, "?" characters are deleted from
                            ' the reply and U+FFFD characters are left in place.
                            s4 = s4.Replace("?", "")
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        ' Exceptions from HttpReplace are ignored, so a failure here never reaches
                        ' the connection-error Catch below.
                        GlobalVariable1.HttpReplace()
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    ' Only a failure in building the request or in Response_TallyRequest lands
                    ' here. The method then returns at once: later ledgers are not queried, no
                    ' sheet is written, and the EmpRow and AutoFilter steps at the end do not run.
                    GlobalVariable1.EndProgressBar()
                    MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Return
                End Try

                Try
                    ' HttpReplace runs a second time for each ledger whose request succeeded, and
                    ' its exceptions are again ignored.
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception
                End Try
                ' The progress bar is ended after every request. The next pass never calls
                ' StartProgressBar1 again.
                GlobalVariable1.EndProgressBar()
                ' Ledger still holds the escaped name at this point, so a name with & is shown as
                ' &amp;.
                WINCER_PF.processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")
                ' The test s4 = Nothing is also true for an empty string. Only this ledger is
                ' skipped, and rows gathered for the others are still written to a sheet.
                If s4 = Nothing Then
                    GlobalVariable1.EndProgressBar()
                    Continue For
                End If

                Try
                    Dim originalString As String = s4
                    ' Encoded line breaks and &quot; are stripped from the raw text before
                    ' parsing. Narrations therefore lose their line breaks and embedded quotes.
                    Dim regex As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    Dim resultString As String = regex.Replace(originalString, "")
                    s4 = resultString
                Catch ex As Exception
                End Try

                Try
                    ' Character 5 is a control character that XML 1.0 does not allow in content,
                    ' so it is replaced with a space before parsing; otherwise Load would reject
                    ' the reply.
                    s4 = s4.Replace(Chr(5), " ")
                Catch ex As Exception
                End Try

                Try
                    Dim xmlDoc As New XmlDocument
                    Try
                        ' The repaired reply is first parsed straight from the string, with no
                        ' file involved.
                        xmlDoc.Load(New IO.StringReader(s4))
                    Catch ex As Exception
                        ' Fallback: GetNewXMLFile receives the text that failed to parse, and the
                        ' document is then read from test_Db.XML under pfFolderPath. If that load
                        ' also fails, the ledger-level Catch swallows it and this ledger adds no
                        ' rows. The file is deleted only on the non-empty sheet path near the end.
                        GetNewXMLFile(s4)
                        xmlDoc.Load(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                    End Try
                    ' The absolute path picks only VOUCHER elements directly under COLLECTION.
                    ' Each one found adds at least one grid row, even if it has no entries.
                    Dim nodes1 As XmlNodeList = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")
                    Dim node As XmlNode
                    For Each node In nodes1
                        ' These start as empty strings for every voucher, so a value read for one
                        ' voucher can't leak into the next.
                        Dim dtdate As String = ""
                        Dim vchtype As String = ""
                        Dim vchno As String = ""
                        Dim dtetally As String = Nothing
                        Try
                            ' The three reads share one Try. A missing DATE node makes InnerText
                            ' throw on Nothing, so type and number then stay "" as well; a missing
                            ' type likewise leaves the number empty.
                            dtdate = node.SelectSingleNode("DATE").InnerText
                            vchtype = node.SelectSingleNode("VOUCHERTYPENAME").InnerText
                            vchno = node.SelectSingleNode("VOUCHERNUMBER").InnerText
                        Catch ex As Exception
                        End Try
                        Try
                            ' dtdate starts as "" rather than Nothing, so the first test is true
                            ' and the block runs for every voucher. A DATE shorter than eight
                            ' characters makes Substring throw here and again in the Catch. That
                            ' second throw leaves this Catch, and the ledger-level Catch then
                            ' drops this ledger's remaining vouchers.
                            If dtdate Is Nothing = False Or dtdate <> "" Then
                                ' DATE is read as yyyyMMdd: characters 6–7 are the day, 4–5 the
                                ' month and 0–3 the year. The CDate result is overwritten on the
                                ' next line, so this line only checks that the parts form a valid
                                ' date.
                                dtetally = CDate(dtdate.Substring(6, 2) & "/" & dtdate.Substring(4, 2) & "/" & dtdate.Substring(0, 4))
                                dtetally = dtdate.Substring(6, 2) & " " & getMonthName(dtdate.Substring(4, 2)) & " " & dtdate.Substring(0, 4)
                            End If
                        Catch ex As Exception
                            ' When CDate rejects the parts, the same day, month-name and year text
                            ' is still built, so any eight-character DATE ends up in the same
                            ' form.
                            dtetally = dtdate.Substring(6, 2) & " " & getMonthName(dtdate.Substring(4, 2)) & " " & dtdate.Substring(0, 4)
                        End Try
                        Try
                            DGV_DisplayExt.Refresh()
                            ' The column count is set again before every new row. Grid columns are
                            ' 0 date, 1 ledger name, 2 voucher type, 3 voucher number, 4 amounts
                            ' containing "-", and 5 all other amounts.
                            DGV_DisplayExt.ColumnCount = 6
                        Catch ex As Exception
                        End Try

                        ' This is the voucher's own row. Its ledger and amount cells are filled by
                        ' whichever entry comes first across the three lists below.
                        DGV_DisplayExt.Rows.Add()
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = dtetally
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = vchtype
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = vchno

                        ' i counts entries across all three lists of one voucher and is not reset
                        ' between them. Example: 2 LEDGERENTRIES and 1 ALLLEDGERENTRIES entry fill
                        ' the voucher's row (i=0) and add two more rows (i=1, i=2), giving three
                        ' rows. A voucher with no entries keeps one row with only date, type and
                        ' number.
                        Dim nodes2 As XmlNodeList = node.SelectNodes("LEDGERENTRIES.LIST")
                        Dim i As Integer = 0
                        Dim node2 As XmlNode
                        For Each node2 In nodes2
                            ' The first entry fills the row already added for the voucher instead
                            ' of adding a new one.
                            If i = 0 Then
                                Dim ledgerName As String = ""
                                Dim ledgerAmt As String = ""
                                Try
                                    ledgerName = node2.SelectSingleNode("LEDGERNAME").InnerText
                                    ' If LEDGERNAME is missing, both values stay "". An empty
                                    ' amount contains neither "-" nor "=", so it lands in column 5
                                    ' as "".
                                    ledgerAmt = node2.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = ledgerName
                                ' Any "-" in the text sends the amount to column 4 with the sign
                                ' removed; otherwise it goes to column 5. Example: "-1500.00" puts
                                ' "1500.00" in column 4, and "2500.00" puts "2500.00" in column 5.
                                If ledgerAmt.Contains("-") Then
                                    If ledgerAmt.Contains("=") Then
                                        Dim s5a As String() = ledgerAmt.Split("=")
                                        ' With "=", only the text after the first "=" is kept and
                                        ' its "-₹ " prefix is dropped. Example: "X=-₹ 800.00"
                                        ' splits into "X" and "-₹ 800.00", which leaves "800.00".
                                        ' Anything the prefix removal misses is cleaned by the
                                        ' digit filter after the loop.
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = s5a(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = ledgerAmt.Replace("-", "")
                                    End If
                                Else
                                    If ledgerAmt.Contains("=") Then
                                        Dim s5a As String() = ledgerAmt.Split("=")
                                        ' The positive form drops " ₹ " with its leading space.
                                        ' Example: "X= ₹ 800.00" leaves "800.00".
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = s5a(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = ledgerAmt
                                    End If
                                End If
                            Else
                                Try
                                    DGV_DisplayExt.Refresh()
                                    DGV_DisplayExt.ColumnCount = 6
                                Catch ex As Exception
                                End Try
                                ' Every entry after the first gets its own row, repeating the
                                ' voucher's date, type and number. Ledger name and amount are then
                                ' placed by the same sign and "=" rules used for the first entry.
                                DGV_DisplayExt.Rows.Add()
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = dtetally
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = vchtype
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = vchno
                                Dim ledgerName As String = ""
                                Dim ledgerAmt As String = ""
                                Try
                                    ledgerName = node2.SelectSingleNode("LEDGERNAME").InnerText
                                    ledgerAmt = node2.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = ledgerName
                                If ledgerAmt.Contains("-") Then
                                    If ledgerAmt.Contains("=") Then
                                        Dim s5a As String() = ledgerAmt.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = s5a(1).Replace("-₹ ", "")
                                    Else

                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = ledgerAmt.Replace("-", "")
                                    End If
                                Else
                                    If ledgerAmt.Contains("=") Then
                                        Dim s5a As String() = ledgerAmt.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = s5a(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = ledgerAmt
                                    End If
                                End If
                            End If
                            i = i + 1
                        Next

                        Try
                            ' This list has its own Try, so a failure here stops only this list.
                            ' The inventory allocations below are still read, and i carries on
                            ' from the previous list.
                            Dim nodes2c As XmlNodeList = node.SelectNodes("ALLLEDGERENTRIES.LIST")
                            For Each node2c As XmlNode In nodes2c
                                ' i is 0 here only when the voucher had no LEDGERENTRIES.LIST
                                ' entry, so this list's first entry then fills the voucher's row.
                                If i = 0 Then
                                    Dim ledgerName As String = ""
                                    Dim ledgerAmt As String = ""
                                    Try
                                        ledgerName = node2c.SelectSingleNode("LEDGERNAME").InnerText
                                        ledgerAmt = node2c.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try

                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = ledgerName
                                    If ledgerAmt.Contains("-") Then
                                        If ledgerAmt.Contains("=") Then
                                            Dim s5a As String() = ledgerAmt.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = s5a(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = ledgerAmt.Replace("-", "")
                                        End If
                                    Else
                                        If ledgerAmt.Contains("=") Then
                                            Dim s5a As String() = ledgerAmt.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = s5a(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = ledgerAmt
                                        End If
                                    End If

                                Else
                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 6
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows.Add()
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = dtetally
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = vchtype
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = vchno
                                    Dim ledgerName As String = ""
                                    Dim ledgerAmt As String = ""
                                    Try
                                        ledgerName = node2c.SelectSingleNode("LEDGERNAME").InnerText
                                        ledgerAmt = node2c.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try

                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = ledgerName
                                    If ledgerAmt.Contains("-") Then
                                        If ledgerAmt.Contains("=") Then
                                            Dim s5a As String() = ledgerAmt.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = s5a(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = ledgerAmt.Replace("-", "")
                                        End If
                                    Else
                                        If ledgerAmt.Contains("=") Then
                                            Dim s5a As String() = ledgerAmt.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = s5a(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = ledgerAmt
                                        End If
                                    End If
                                End If
                                i = i + 1
                            Next
                        Catch ex As Exception
                        End Try

                        '<ALLINVENTORYENTRIES.LIST>
                        Try
                            '**********************************************************************
                            Dim nodes2inv As XmlNodeList = node.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                            ' Only the ACCOUNTINGALLOCATIONS.LIST children of each inventory entry
                            ' are read, and they share the same i count with the two lists above.
                            For Each node2inv As XmlNode In nodes2inv
                                If i = 0 Then
                                    Dim ledgerName As String = ""
                                    Dim ledgerAmt As String = ""
                                    Try
                                        ledgerName = node2inv.SelectSingleNode("LEDGERNAME").InnerText
                                        ledgerAmt = node2inv.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = ledgerName
                                    If ledgerAmt.Contains("-") Then
                                        If ledgerAmt.Contains("=") Then
                                            Dim s5a As String() = ledgerAmt.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = s5a(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = ledgerAmt.Replace("-", "")
                                        End If
                                    Else
                                        If ledgerAmt.Contains("=") Then
                                            Dim s5a As String() = ledgerAmt.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = s5a(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = ledgerAmt

                                        End If
                                    End If

                                Else
                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 6
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows.Add()
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = dtetally
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = vchtype
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = vchno
                                    Dim ledgerName As String = ""
                                    Dim ledgerAmt As String = ""
                                    Try
                                        ledgerName = node2inv.SelectSingleNode("LEDGERNAME").InnerText
                                        ledgerAmt = node2inv.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try

                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = ledgerName
                                    If ledgerAmt.Contains("-") Then
                                        If ledgerAmt.Contains("=") Then
                                            Dim s5a As String() = ledgerAmt.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = s5a(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = ledgerAmt.Replace("-", "")
                                        End If
                                    Else
                                        If ledgerAmt.Contains("=") Then
                                            Dim s5a As String() = ledgerAmt.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = s5a(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = ledgerAmt
                                        End If
                                    End If
                                End If
                                i = i + 1
                            Next
                            '**********************************************************************
                        Catch ex As Exception
                        End Try
                    Next
                Catch ex As Exception
                End Try

            Next

            'Cell Formatting
            Try
                ' This pass runs once, after every ledger has been read. A cell that was never
                ' filled is Nothing and is skipped. In a filled cell, every character other than
                ' 0–9 and "." is removed. Example: "₹ 1,234.50" becomes "1234.50".
                Dim rr As Integer = DGV_DisplayExt.Rows.Count - 1
                For j As Integer = 0 To rr
                    If DGV_DisplayExt.Rows(j).Cells(4).Value Is Nothing = False Then
                        DGV_DisplayExt.Rows(j).Cells(4).Value = DGV_DisplayExt.Rows(j).Cells(4).Value.ToString.Replace("-", "")
                        Dim a1 As String = DGV_DisplayExt.Rows(j).Cells(4).Value
                        ' VB treats "" as equal to Nothing, so an empty amount skips the filter
                        ' and is written back unchanged.
                        If a1 = Nothing = False Then
                            ' For Each walks the original string even though a1 is reassigned
                            ' inside the loop, so each character is still visited. Replace removes
                            ' every copy of an unwanted character the first time it is met.
                            For Each c As Char In a1
                                Select Case c
                                    Case "1"c
                                    Case "2"c
                                    Case "3"c
                                    Case "4"c
                                    Case "5"c
                                    Case "6"c
                                    Case "7"c
                                    Case "8"c
                                    Case "9"c
                                    Case "0"c
                                    Case "."c
                                    Case Else
                                        a1 = a1.Replace(c, String.Empty)
                                End Select
                            Next
                        End If
                        DGV_DisplayExt.Rows(j).Cells(4).Value = a1
                    End If
                    ' Column 5 skips the separate "-" removal, but the digit filter drops any "-"
                    ' anyway.
                    If DGV_DisplayExt.Rows(j).Cells(5).Value Is Nothing = False Then
                        Dim a1 As String = DGV_DisplayExt.Rows(j).Cells(5).Value
                        If a1 = Nothing = False Then
                            For Each c As Char In a1
                                Select Case c
                                    Case "1"c
                                    Case "2"c
                                    Case "3"c
                                    Case "4"c
                                    Case "5"c
                                    Case "6"c
                                    Case "7"c
                                    Case "8"c
                                    Case "9"c
                                    Case "0"c
                                    Case "."c
                                    Case Else
                                        a1 = a1.Replace(c, String.Empty)
                                End Select
                            Next
                        End If
                        DGV_DisplayExt.Rows(j).Cells(5).Value = a1
                    End If
                Next
            Catch ex As Exception
            End Try

            ' This alignment affects only the grid on the form. The worksheet is aligned
            ' separately below.
            DGV_DisplayExt.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_DisplayExt.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            GlobalVariable1.GFName = "VchWithSuspenseAcct"
            ' No rows were added for any ledger, so a sheet containing only "No Records Found" is
            ' made instead of the report.
            If DGV_DisplayExt.RowCount = 0 Then
                GlobalVariable1.EndProgressBar()
                '------------Opening New Sheet at Last Position-------------
                Try
                    Dim newSheet, currentSheet, lastSheet
                    ' Add with only the After argument puts the new sheet right after the
                    ' currently active sheet and makes it active, so each ActiveSheet call below
                    ' refers to it.
                    newSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                    currentSheet = "VchWithSuspenseAcct"
                    Try
                        ' The name comes from ListOfSheetNames for this key. If the rename fails,
                        ' for example because a sheet with that name already exists, the sheet
                        ' keeps the name Excel gave it.
                        SheetFileName = GlobalVariable1.ListOfSheetNames(currentSheet)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
                    Catch ex As Exception
                    End Try

                    ' The range covers every cell of the sheet and leaves all of it selected. The
                    ' bold on the next lines applies to that whole selection, A1 included.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.Selection.Font.bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.COlumns.Autofit
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception
                End Try
                ' This Return leaves the method, so the EmpRow and AutoFilter steps after the
                ' outer Try do not run for an empty result.
                Return
            End If

            Dim newSheet1, currentSheet1, lastSheet1
            ' The report sheet is placed and named the same way as the empty-result sheet above.
            newSheet1 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

            currentSheet1 = "VchWithSuspenseAcct"
            Try
                SheetFileName = GlobalVariable1.ListOfSheetNames(currentSheet1)
                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
            Catch ex As Exception
            End Try
            Try
                GlobalVariable1.Delimiters()
            Catch ex As Exception
            End Try

            ' Grid columns are zero-based and Excel cells are one-based, so grid column i is
            ' written to sheet column i + 1. Grid amount columns 4 and 5 therefore become sheet
            ' columns E and F.
            For i As Integer = 0 To DGV_DisplayExt.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).Value = DGV_DisplayExt.Columns(i).HeaderText.ToString
            Next i

            With Globals.ThisAddIn.Application.ActiveSheet.Range("A1")
                .EntireRow.Font.Bold = True
            End With

            ' Copying without header text puts only cell values, as tab-separated lines, on the
            ' clipboard, because the headers are already in row 1. SetText replaces whatever the
            ' clipboard held before.
            DGV_DisplayExt.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            Me.DGV_DisplayExt.SelectAll()
            Dim dataObj As DataObject = TryCast(DGV_DisplayExt.GetClipboardContent(), DataObject)
            Dim s As String = TryCast(dataObj.GetData(DataFormats.UnicodeText), String)
            Clipboard.SetText(s, TextDataFormat.UnicodeText)
            ' Pasting at A3 leaves row 2 empty between the header row and the data.
            Globals.ThisAddIn.Application.ActiveSheet.Range("A3").Select()
            Globals.ThisAddIn.Application.ActiveSheet.Paste
            releaseObject1(Globals.ThisAddIn.Application.ActiveSheet)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

            ' FreezePanes freezes the rows above the selected row, so selecting row 2 keeps the
            ' header row in view.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            With Globals.ThisAddIn.Application.ActiveSheet
                ' Each used column is checked in turn. Any column wider than 80 after autofit is
                ' capped at 80 and gets wrap text, so long values grow taller instead of wider.
                For c As Object = 0 To (.UsedRange.columns.count) - 1
                    .cells(1, c + 1).entirecolumn.select
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        .cells(1, c + 1).entirecolumn.WrapText = True
                    End If
                    .cells(1, c + 1).select
                Next c
            End With
            Try
                ' These steps right-align columns A, D, E and F. Because they run after the left
                ' alignment set for column A above, column A ends up right-aligned.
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
                ' E and F hold the two amount columns, so the Comma style formats exactly the
                ' filtered amount text.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            ' The progress bar is ended once more before the file cleanup and the final sheet
            ' steps.
            GlobalVariable1.EndProgressBar()
            Try
                ' The fallback file from a failed parse is deleted only on this non-empty path. A
                ' missing file is checked for first, and a failed delete is ignored.
                If System.IO.File.Exists(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try

            GlobalVariable1.FreezeHeaderRow()

            Try
                GlobalVariable1.HormoniseColName()
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
        Catch ex As Exception
            ' After this Catch, execution continues to EmpRow and AutoFilter, so they run whether
            ' the main Try finished or failed. Only the two Returns above skip them.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try

        Try
            ' Exceptions from EmpRow are ignored, so the AutoFilter step below still runs.
            EmpRow()
        Catch ex As Exception
        End Try

        Try
            Globals.ThisAddIn.Application.Range("A1").Select()
            ' AutoFilter with no arguments turns filter arrows on or off for the data around A1.
            ' On a sheet that already has them, this call would remove them.
            Globals.ThisAddIn.Application.Selection.AutoFilter
        Catch ex As Exception
        End Try
    End Sub
#End Region
End Class
