' Pulls voucher data for each ledger in Ary_CashTransUnsecuredLoan4Ledgers through an XML export
' request, keeps only the vouchers that post to a ledger named exactly "Cash", and writes the rows
' to a new Excel worksheet. For each ledger, the name is escaped for XML and placed with the date
' range into GlobalVariable1.RequestXML. The response is then repaired, stripped of encoded line
' breaks and parsed with XmlDocument. Each voucher becomes one row of DGV_DisplayExt per ledger
' entry, so the grid acts as a staging buffer until every ledger is done. After that, the amount
' columns are reduced to digits and dots, copied through the clipboard to the sheet, and
' formatted. The class field Ledger, GlobalVariable1.RequestXML and a temporary test_Db.XML file
' under pfFolderPath are shared across these steps.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.Xml
Imports WINCER_PF
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_LedgerScrutiny_3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds one grid row per ledger entry of each matching voucher, then writes the grid to a
    ''' sheet. Screen updating and alerts are switched off first. They are switched back on in the
    ''' outer Catch, and screen updating alone is switched back on in the connection-error exit. A
    ''' connection failure on any ledger leaves the method before a sheet is written, while a parse
    ''' failure only skips that ledger.
    ''' </summary>
    Private Sub CashTransUnsecuredLoans()
        ' With updating off, the many Select and sheet-add calls below do not redraw the window
        ' one by one. With alerts off, Excel does not stop to ask the user anything while sheets
        ' are added and renamed.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' Unbinding first lets Rows.Clear run, since a data-bound grid does not allow its rows to
        ' be cleared directly. Clearing also keeps rows from an earlier run out of this sheet,
        ' because every row is appended and the whole grid is copied at the end.
        DGV_DisplayExt.DataSource = Nothing
        DGV_DisplayExt.Rows.Clear()
        Try
            GlobalVariable1.StartProgressBar1()
            Dim response As String = Nothing
            ' The request text is rebuilt for every ledger below, so nothing from an earlier
            ' report is sent.
            GlobalVariable1.RequestXML = Nothing
            ' Each element is turned into text with ToString. The Ledger field is overwritten on
            ' every pass and is also used in the progress and error messages.
            For Each ss As Object In Ary_CashTransUnsecuredLoan4Ledgers

                Ledger = ss.ToString
                ' Each check below runs in turn, so every listed character found is rewritten. "&"
                ' and "<" are escaped and double quotes are dropped because the name goes inside a
                ' quoted CHILDOF value in the XML request. The accented letters are sent as numeric
                ' character references.
                If Ledger.Contains("&") Or Ledger.Contains("<") Then
                    Try : Ledger = Ledger.Replace("&", "&amp;").Replace("<", "&lt;") : Catch exx As Exception : End Try
                End If
                If Ledger.Contains("""") Then
                    Try : Ledger = Ledger.Replace("""", "") : Catch exx As Exception : End Try
                End If
                ' The "&" escape runs before these accent checks, so the "&" of a reference added
                ' here is not escaped again. For example, "Â & Co" first becomes "Â &amp; Co" and
                ' then "&#194; &amp; Co". If the order were reversed, "&#194;" would turn into
                ' "&amp;#194;".
                If Ledger.Contains("Â") Then
                    Try : Ledger = Ledger.Replace("Â", "&#194;") : Catch exx As Exception : End Try
                End If
                If Ledger.Contains("Ĉ") Then
                    Try : Ledger = Ledger.Replace("Ĉ", "&#264;") : Catch exx As Exception : End Try
                End If
                If Ledger.Contains("Ê") Then
                    Try : Ledger = Ledger.Replace("Ê", "&#202;") : Catch exx As Exception : End Try
                End If
                If Ledger.Contains("Ĝ") Then
                    Try : Ledger = Ledger.Replace("Ĝ", "&#284;") : Catch exx As Exception : End Try
                End If
                If Ledger.Contains("Ĥ") Then
                    Try : Ledger = Ledger.Replace("Ĥ", "&#292;") : Catch exx As Exception : End Try
                End If
                If Ledger.Contains("Î") Then
                    Try : Ledger = Ledger.Replace("Î", "&#206;") : Catch exx As Exception : End Try
                End If
                If Ledger.Contains("Ĵ") Then
                    Try : Ledger = Ledger.Replace("Ĵ", "&#308;") : Catch exx As Exception : End Try
                End If
                If Ledger.Contains("Ô") Then
                    Try : Ledger = Ledger.Replace("Ô", "&#212;") : Catch exx As Exception : End Try
                End If
                If Ledger.Contains("Ŝ") Then
                    Try : Ledger = Ledger.Replace("Ŝ", "&#348;") : Catch exx As Exception : End Try
                End If
                If Ledger.Contains("Û") Then
                    Try : Ledger = Ledger.Replace("Û", "&#219;") : Catch exx As Exception : End Try
                End If
                If Ledger.Contains("Ŵ") Then
                    Try : Ledger = Ledger.Replace("Ŵ", "&#372;") : Catch exx As Exception : End Try
                End If
                If Ledger.Contains("Ŷ") Then
                    Try : Ledger = Ledger.Replace("Ŷ", "&#374;") : Catch exx As Exception : End Try
                End If
                If Ledger.Contains("Ẑ") Then
                    Try : Ledger = Ledger.Replace("Ẑ", "&#7824;") : Catch exx As Exception : End Try

                End If
                If Ledger.Contains("â") Then
                    Try : Ledger = Ledger.Replace("â", "&#226;") : Catch exx As Exception : End Try
                End If
                If Ledger.Contains("ĉ") Then
                    Try : Ledger = Ledger.Replace("ĉ", "&#265;") : Catch exx As Exception : End Try
                End If
                If Ledger.Contains("ê") Then
                    Try : Ledger = Ledger.Replace("ê", "&#234;") : Catch exx As Exception : End Try
                End If
                If Ledger.Contains("ĝ") Then
                    Try : Ledger = Ledger.Replace("ĝ", "&#285;") : Catch exx As Exception : End Try
                End If
                If Ledger.Contains("ĥ") Then
                    Try : Ledger = Ledger.Replace("ĥ", "&#293;") : Catch exx As Exception : End Try
                End If
                If Ledger.Contains("î") Then
                    Try : Ledger = Ledger.Replace("î", "&#238;") : Catch exx As Exception : End Try
                End If
                If Ledger.Contains("ĵ") Then
                    Try : Ledger = Ledger.Replace("ĵ", "&#309;") : Catch exx As Exception : End Try
                End If
                If Ledger.Contains("ô") Then
                    Try : Ledger = Ledger.Replace("ô", "&#244;") : Catch exx As Exception : End Try
                End If
                If Ledger.Contains("ŝ") Then
                    Try : Ledger = Ledger.Replace("ŝ", "&#349;") : Catch exx As Exception : End Try
                End If
                If Ledger.Contains("û") Then
                    Try : Ledger = Ledger.Replace("û", "&#251;") : Catch exx As Exception : End Try
                End If
                If Ledger.Contains("ŵ") Then
                    Try : Ledger = Ledger.Replace("ŵ", "&#373;") : Catch exx As Exception : End Try
                End If
                If Ledger.Contains("ŷ") Then
                    Try : Ledger = Ledger.Replace("ŷ", "&#375;") : Catch exx As Exception : End Try
                End If
                If Ledger.Contains("ẑ") Then
                    Try : Ledger = Ledger.Replace("ẑ", "&#7825;") : Catch exx As Exception : End Try
                Else
                    Ledger = Ledger
                End If

                Try
                    ' The ledger name goes inside double quotes in CHILDOF, so the request is for
                    ' the VOUCHERS:LEDGER collection under that one ledger. Both dates are written
                    ' as day/month/year with no zero padding and are also wrapped in double
                    ' quotes. For example, day 5 of month 4 is written as "5/4/" followed by the
                    ' four-digit year.
                    GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>Vouchers of Party</ID></HEADER><BODY><DESC><STATICVARIABLES><EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Chr(34) & Dtp_StartDate_Ext.Value.Day & "/" & Dtp_StartDate_Ext.Value.Month & "/" & Dtp_StartDate_Ext.Value.Year & Chr(34) & "</SVFROMDATE><SVTODATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Chr(34) & Dtp_EndDate_Ext.Value.Day & "/" & Dtp_EndDate_Ext.Value.Month & "/" & Dtp_EndDate_Ext.Value.Year & Chr(34) & "</SVTODATE></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=" & Chr(34) & "Vouchers of Party" & Chr(34) & " ISMODIFY=" & Chr(34) & "No" & Chr(34) & "><TYPE>VOUCHERS:LEDGER</TYPE><CHILDOF>" & Chr(34) & Ledger & Chr(34) & "</CHILDOF><FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                    response = Nothing
                    ' Response_TallyRequest takes no argument, so the request must already be in
                    ' GlobalVariable1.RequestXML when it is called. Any exception from it reaches
                    ' the Catch at the end of this Try. That Catch leaves the whole method, so
                    ' ledgers already read are not written to a sheet.
                    response = GlobalVariable1.Response_TallyRequest()
                    Try
                        ' The branch is picked from the escaped Ledger built above, so this must
                        ' run before Ledger changes again. Every "?" and U+FFFD character in the
                        ' whole response, not only those inside ledger names, becomes the one
                        ' accented letter of that branch. A name holding "&" and no listed
                        ' accented letter matches none of these and falls to the Else branch.
                        If Ledger.Contains("&#194;") Then
                            Try : response = response.Replace("?", "Â") : Catch exx As Exception : End Try
                            Try : response = response.Replace("�", "Â") : Catch exx As Exception : End Try

                        ElseIf Ledger.Contains("&#264;") Then
                            Try : response = response.Replace("?", "Ĉ") : Catch exx As Exception : End Try
                            Try : response = response.Replace("�", "Ĉ") : Catch exx As Exception : End Try

                        ElseIf Ledger.Contains("&#202;") Then
                            Try : response = response.Replace("?", "Ê") : Catch exx As Exception : End Try
                            Try : response = response.Replace("�", "Ê") : Catch exx As Exception : End Try

                        ElseIf Ledger.Contains("&#284;") Then
                            Try : response = response.Replace("?", "Ĝ") : Catch exx As Exception : End Try
                            Try : response = response.Replace("�", "Ĝ") : Catch exx As Exception : End Try

                        ElseIf Ledger.Contains("&#292;") Then
                            Try : response = response.Replace("?", "Ĥ") : Catch exx As Exception : End Try
                            Try : response = response.Replace("�", "Ĥ") : Catch exx As Exception : End Try

                        ElseIf Ledger.Contains("&#206;") Then
                            Try : response = response.Replace("?", "Î") : Catch exx As Exception : End Try
                            Try : response = response.Replace("�", "Î") : Catch exx As Exception : End Try

                        ElseIf Ledger.Contains("&#308;") Then
                            Try : response = response.Replace("?", "Ĵ") : Catch exx As Exception : End Try
                            Try : response = response.Replace("�", "Ĵ") : Catch exx As Exception : End Try

                        ElseIf Ledger.Contains("&#212;") Then
                            Try : response = response.Replace("?", "Ô") : Catch exx As Exception : End Try
                            Try : response = response.Replace("�", "Ô") : Catch exx As Exception : End Try

                        ElseIf Ledger.Contains("&#348;") Then
                            Try : response = response.Replace("?", "Ŝ") : Catch exx As Exception : End Try
                            Try : response = response.Replace("�", "Ŝ") : Catch exx As Exception : End Try

                        ElseIf Ledger.Contains("&#219;") Then
                            Try : response = response.Replace("?", "Û") : Catch exx As Exception : End Try
                            Try : response = response.Replace("�", "Û") : Catch exx As Exception : End Try

                        ElseIf Ledger.Contains("&#372;") Then
                            Try : response = response.Replace("?", "Ŵ") : Catch exx As Exception : End Try
                            Try : response = response.Replace("�", "Ŵ") : Catch exx As Exception : End Try

                        ElseIf Ledger.Contains("&#374;") Then
                            Try : response = response.Replace("?", "Ŷ") : Catch exx As Exception : End Try
                            Try : response = response.Replace("�", "Ŷ") : Catch exx As Exception : End Try

                        ElseIf Ledger.Contains("&#7824;") Then
                            Try : response = response.Replace("?", "Ẑ") : Catch exx As Exception : End Try
                            Try : response = response.Replace("�", "Ẑ") : Catch exx As Exception : End Try

                        ElseIf Ledger.Contains("&#226;") Then
                            Try : response = response.Replace("?", "â") : Catch exx As Exception : End Try
                            Try : response = response.Replace("�", "â") : Catch exx As Exception : End Try

                        ElseIf Ledger.Contains("&#265;") Then
                            Try : response = response.Replace("?", "ĉ") : Catch exx As Exception : End Try
                            Try : response = response.Replace("�", "ĉ") : Catch exx As Exception : End Try

                        ElseIf Ledger.Contains("&#234;") Then
                            Try : response = response.Replace("?", "ê") : Catch exx As Exception : End Try
                            Try : response = response.Replace("�", "ê") : Catch exx As Exception : End Try

                        ElseIf Ledger.Contains("&#285;") Then
                            Try : response = response.Replace("?", "ĝ") : Catch exx As Exception : End Try
                            Try : response = response.Replace("�", "ĝ") : Catch exx As Exception : End Try

                        ElseIf Ledger.Contains("&#293;") Then
                            Try : response = response.Replace("?", "ĥ") : Catch exx As Exception : End Try
                            Try : response = response.Replace("�", "ĥ") : Catch exx As Exception : End Try

                        ElseIf Ledger.Contains("&#238;") Then
                            Try : response = response.Replace("?", "î") : Catch exx As Exception : End Try
                            Try : response = response.Replace("�", "î") : Catch exx As Exception : End Try

                        ElseIf Ledger.Contains("&#309;") Then
                            Try : response = response.Replace("?", "ĵ") : Catch exx As Exception : End Try
                            Try : response = response.Replace("�", "ĵ") : Catch exx As Exception : End Try

                        ElseIf Ledger.Contains("&#244;") Then
                            Try : response = response.Replace("?", "ô") : Catch exx As Exception : End Try
                            Try : response = response.Replace("�", "ô") : Catch exx As Exception : End Try

                        ElseIf Ledger.Contains("&#349;") Then
                            Try : response = response.Replace("?", "ŝ") : Catch exx As Exception : End Try
                            Try : response = response.Replace("�", "ŝ") : Catch exx As Exception : End Try

                        ElseIf Ledger.Contains("&#251;") Then
                            Try : response = response.Replace("?", "û") : Catch exx As Exception : End Try
                            Try : response = response.Replace("�", "û") : Catch exx As Exception : End Try

                        ElseIf Ledger.Contains("&#373;") Then
                            Try : response = response.Replace("?", "ŵ") : Catch exx As Exception : End Try
                            Try : response = response.Replace("�", "ŵ") : Catch exx As Exception : End Try

                        ElseIf Ledger.Contains("&#375;") Then
                            Try : response = response.Replace("?", "ŷ") : Catch exx As Exception : End Try
                            Try : response = response.Replace("�", "ŷ") : Catch exx As Exception : End Try

                        ElseIf Ledger.Contains("&#7825;") Then
                            Try : response = response.Replace("?", "ẑ") : Catch exx As Exception : End Try
                            Try : response = response.Replace("�", "ẑ") : Catch exx As Exception : End Try

                        Else
                            ' When no listed accented letter was escaped into the name, every "?"
                            ' is removed outright and U+FFFD characters stay as they are. For
                            ' example, "A?B" becomes "AB".
                            response = response.Replace("?", "")
                        End If
                    Catch ex As Exception

                    End Try

                    Try
                        ' HttpReplace is called here and once more just after this Try whenever
                        ' the request succeeded. Exceptions from both calls are ignored.
                        GlobalVariable1.HttpReplace()
                    Catch ex As Exception

                    End Try
                Catch ex As Exception
                    ' The progress bar is closed and screen updating restored before the early
                    ' exit, because none of the later steps run. DisplayAlerts is not changed on
                    ' this path.
                    GlobalVariable1.EndProgressBar()
                    MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try
                GlobalVariable1.EndProgressBar()
                ' The progress window shows Ledger after escaping, so a name holding "&" appears
                ' with "&amp;".
                processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")
                ' A String compared with Nothing is also equal to "", so an empty response skips
                ' this ledger. Later ledgers are still requested, and all gathered rows are written.
                If response = Nothing Then
                    GlobalVariable1.EndProgressBar()
                    Continue For
                End If

                ' The regex result is written back only if Replace succeeds. If it throws,
                ' response keeps the unstripped text and parsing still goes ahead.
                Dim txnResponse = response
                Try
                    ' Encoded CR/LF pairs, lone LF or CR, and &quot; entities are removed before
                    ' parsing, so line breaks and quotes inside names or narration are lost. For
                    ' example, "A&#13;&#10;B" becomes "AB". The pair is listed first so it is
                    ' removed as one match.
                    Dim regex = New System.Text.RegularExpressions.Regex("" & "&#13;&#10;" & "|" & "&#10;" & "|" & "&#13;" & "|" & "&quot;", System.Text.RegularExpressions.RegexOptions.Compiled)
                    Dim EmpResult = regex.Replace(txnResponse, "")
                    response = EmpResult
                Catch ex As Exception

                End Try

                Try
                    ' Chr(5) is a control character that XML 1.0 does not allow, so
                    ' XmlDocument.Load would reject the text if it stayed. It is replaced with a
                    ' space rather than removed, so the words around it stay apart.
                    response = response.Replace(Chr(5), " ")
                Catch ex As Exception

                End Try
                Try
                    Dim txglXmlDoc As New XmlDocument
                    Try
                        ' If the text does not parse, it is passed to GetNewXMLFile and the
                        ' document is then loaded from test_Db.XML under pfFolderPath. If that
                        ' load also throws, the handler at the end of this ledger shows a message
                        ' and the loop moves on to the next ledger. The file is deleted only near
                        ' the end of the method, on the path that writes rows.
                        txglXmlDoc.Load(New StringReader(response))
                    Catch ex As Exception
                        GetNewXMLFile(response)
                        txglXmlDoc.Load(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                    End Try

                    ' The path is absolute, so only VOUCHER elements under
                    ' ENVELOPE/BODY/DATA/COLLECTION are read. A response without them adds no rows
                    ' for this ledger.
                    Dim txglXmlNodes As XmlNodeList = txglXmlDoc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")
                    For Each txglXmlNode As XmlNode In txglXmlNodes

                        ' rowcounttxgl counts the grid rows added for this voucher, so they can be
                        ' removed together if no entry names "Cash". LedAryList gathers the ledger
                        ' name of every entry in the voucher for that check.
                        Dim rowcounttxgl As Integer = 0
                        Dim LedAryList As New ArrayList

                        Dim txgldate As String = ""
                        Dim txgltype As String = ""
                        Dim txglrefno As String = ""
                        ' The date stays Nothing when DATE is missing or empty, so column 0 of
                        ' this voucher's rows is left blank.
                        Dim txglrefnodate As String = Nothing
                        Try
                            ' The three reads share one Try. A missing DATE makes SelectSingleNode
                            ' return Nothing and InnerText throw, so the type and number also stay
                            ' "". A missing VOUCHERNUMBER keeps the date and type already read.
                            txgldate = txglXmlNode.SelectSingleNode("DATE").InnerText
                            txgltype = txglXmlNode.SelectSingleNode("VOUCHERTYPENAME").InnerText
                            txglrefno = txglXmlNode.SelectSingleNode("VOUCHERNUMBER").InnerText
                        Catch ex As Exception

                        End Try
                        Try
                            If txgldate IsNot Nothing AndAlso txgldate <> "" Then
                                ' DATE is read as yyyyMMdd: characters 7–8 give the day, 5–6 the
                                ' month and 1–4 the year. The CDate result is overwritten on the
                                ' next line. If CDate throws, the Catch builds the same text, so
                                ' CDate changes the outcome only by running the Substring calls.
                                txglrefnodate = CDate(txgldate.Substring(6, 2) & "/" & txgldate.Substring(4, 2) & "/" & txgldate.Substring(0, 4))
                                ' The shown form is day, a space, the month name from getMonthName
                                ' for the two-digit month text, a space, and the year.
                                txglrefnodate = txgldate.Substring(6, 2) & " " & getMonthName(txgldate.Substring(4, 2)) & " " & txgldate.Substring(0, 4)
                            End If
                        Catch ex As Exception
                            ' A DATE shorter than 8 characters throws here as well. That exception
                            ' reaches the handler at the end of the ledger, and the rest of
                            ' this ledger's vouchers are not read.
                            txglrefnodate = txgldate.Substring(6, 2) & " " & getMonthName(txgldate.Substring(4, 2)) & " " & txgldate.Substring(0, 4)
                        End Try
                        Try
                            DGV_DisplayExt.Refresh()
                            ' Six columns are used throughout: 0 date, 1 ledger name, 2 voucher
                            ' type, 3 voucher number, 4 amount that contained "-", and 5 any other
                            ' amount. Setting the count when it is already six leaves the columns
                            ' as they are.
                            DGV_DisplayExt.ColumnCount = 6
                        Catch ex As Exception

                        End Try
                        ' This first row carries the voucher's date, type and number. The
                        ' voucher's first ledger entry fills the name and amount cells of this
                        ' same row, and each later entry adds a row of its own.
                        DGV_DisplayExt.Rows.Add()
                        rowcounttxgl += 1
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = txglrefnodate
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = txgltype
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = txglrefno

                        Dim txgllineXmlNodes As XmlNodeList = txglXmlNode.SelectNodes("LEDGERENTRIES.LIST")
                        Dim txgllinecount As Integer = 0
                        ' txgllinecount is shared by this loop and the two loops after it. Only
                        ' the voucher's very first entry, from whichever list it comes, fills the
                        ' row added above. For example, a voucher with no LEDGERENTRIES.LIST and
                        ' two ALLLEDGERENTRIES.LIST entries gets two rows, and rowcounttxgl is 2.
                        ' A voucher with no entries at all keeps one row with blank name and
                        ' amounts.
                        For Each txgllineXmlNode As XmlNode In txgllineXmlNodes
                            If txgllinecount = 0 Then
                                Dim txgllname As String = ""
                                Dim txgllamount As String = ""
                                Try
                                    ' If LEDGERNAME is missing, the throw comes before Add, so no
                                    ' name is recorded. If only AMOUNT is missing, the name is
                                    ' recorded and the amount stays "".
                                    txgllname = txgllineXmlNode.SelectSingleNode("LEDGERNAME").InnerText
                                    LedAryList.Add(txgllname)
                                    txgllamount = txgllineXmlNode.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try

                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = txgllname
                                ' The sign decides the column: text with "-" goes to index 4 and
                                ' the rest goes to index 5. With "=", only the text between the
                                ' first and second "=" is kept. For example, "a=-₹ 12.50" splits
                                ' into "a" and "-₹ 12.50", which becomes "12.50" in index 4.
                                ' Without "=", "-1000.00" becomes "1000.00". An empty amount lands
                                ' in index 5 as "".
                                If txgllamount.Contains("-") Then
                                    If txgllamount.Contains("=") Then
                                        Dim spanname() As String = txgllamount.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = spanname(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = txgllamount.Replace("-", "")
                                    End If
                                Else
                                    If txgllamount.Contains("=") Then
                                        Dim spanname() As String = txgllamount.Split("=")
                                        ' The positive branch removes " ₹ " with a space before
                                        ' the symbol, while the negative branch removes "-₹ ". Any
                                        ' symbol or space left over is cleared by the digit filter
                                        ' after all ledgers are read.
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = spanname(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = txgllamount
                                    End If
                                End If
                            Else
                                ''For Ledger Details
                                Try
                                    DGV_DisplayExt.Refresh()
                                    DGV_DisplayExt.ColumnCount = 6
                                Catch ex As Exception

                                End Try
                                ' Each entry after the first gets its own row, with the voucher's
                                ' date, type and number repeated so every row stands on its own on
                                ' the sheet.
                                DGV_DisplayExt.Rows.Add()
                                rowcounttxgl += 1

                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = txglrefnodate

                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = txgltype

                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = txglrefno

                                Dim txgllname As String = ""
                                Dim txgllamount As String = ""
                                Try
                                    txgllname = txgllineXmlNode.SelectSingleNode("LEDGERNAME").InnerText
                                    LedAryList.Add(txgllname)
                                    txgllamount = txgllineXmlNode.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try

                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = txgllname
                                If txgllamount.Contains("-") Then
                                    If txgllamount.Contains("=") Then
                                        Dim spanname() As String = txgllamount.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = spanname(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = txgllamount.Replace("-", "")
                                    End If
                                Else
                                    If txgllamount.Contains("=") Then
                                        Dim spanname() As String = txgllamount.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = spanname(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = txgllamount
                                    End If
                                End If
                            End If
                            txgllinecount += 1
                        Next

                        ''Additional Ledger List
                        Try
                            ' This handles ALLLEDGERENTRIES.LIST in the same way as the list
                            ' above. Its Try stops only the rest of this list on an error, and
                            ' rows already added stay counted in rowcounttxgl.
                            Dim txgllineXmlNodes1 = txglXmlNode.SelectNodes("ALLLEDGERENTRIES.LIST")
                            For Each txgllineXmlNode As XmlNode In txgllineXmlNodes1
                                If txgllinecount = 0 Then
                                    Dim txgllname As String = ""
                                    Dim txgllamount As String = ""
                                    Try
                                        txgllname = txgllineXmlNode.SelectSingleNode("LEDGERNAME").InnerText
                                        LedAryList.Add(txgllname)
                                        txgllamount = txgllineXmlNode.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = txgllname
                                    If txgllamount.Contains("-") Then
                                        If txgllamount.Contains("=") Then
                                            Dim spanname() As String = txgllamount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = spanname(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = txgllamount.Replace("-", "")
                                        End If
                                    Else
                                        If txgllamount.Contains("=") Then
                                            Dim spanname() As String = txgllamount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = spanname(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = txgllamount
                                        End If
                                    End If
                                Else
                                    ''For Ledger Details
                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 6
                                    Catch ex As Exception

                                    End Try
                                    DGV_DisplayExt.Rows.Add()
                                    rowcounttxgl += 1
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = txglrefnodate

                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = txgltype
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = txglrefno
                                    Dim txgllname As String = ""
                                    Dim txgllamount As String = ""
                                    Try
                                        txgllname = txgllineXmlNode.SelectSingleNode("LEDGERNAME").InnerText
                                        LedAryList.Add(txgllname)
                                        txgllamount = txgllineXmlNode.SelectSingleNode("AMOUNT").InnerText

                                    Catch ex As Exception

                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = txgllname
                                    If txgllamount.Contains("-") Then
                                        If txgllamount.Contains("=") Then
                                            Dim spanname() As String = txgllamount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = spanname(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = txgllamount.Replace("-", "")
                                        End If
                                    Else
                                        If txgllamount.Contains("=") Then
                                            Dim spanname() As String = txgllamount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = spanname(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = txgllamount
                                        End If
                                    End If
                                End If
                                txgllinecount += 1
                            Next
                        Catch ex As Exception

                        End Try

                        Try
                            ' Ledger allocations nested inside inventory entries are read here as
                            ' well, so their ledger names also count in the "Cash" check.
                            Dim txgllineXmlNodes2 = txglXmlNode.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                            For Each txgllineXmlNode As XmlNode In txgllineXmlNodes2
                                If txgllinecount = 0 Then
                                    Dim txgllname As String = ""
                                    Dim txgllamount As String = ""
                                    Try
                                        txgllname = txgllineXmlNode.SelectSingleNode("LEDGERNAME").InnerText
                                        LedAryList.Add(txgllname)
                                        txgllamount = txgllineXmlNode.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = txgllname
                                    If txgllamount.Contains("-") Then
                                        If txgllamount.Contains("=") Then
                                            Dim spanname() As String = txgllamount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = spanname(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = txgllamount.Replace("-", "")
                                        End If
                                    Else
                                        If txgllamount.Contains("=") Then
                                            Dim spanname() As String = txgllamount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = spanname(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = txgllamount
                                        End If
                                    End If
                                Else
                                    ''For Ledger Details
                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 6
                                    Catch ex As Exception

                                    End Try

                                    DGV_DisplayExt.Rows.Add()
                                    rowcounttxgl += 1
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = txglrefnodate

                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = txgltype
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = txglrefno
                                    Dim txgllname As String = ""
                                    Dim txgllamount As String = ""
                                    Try
                                        txgllname = txgllineXmlNode.SelectSingleNode("LEDGERNAME").InnerText
                                        LedAryList.Add(txgllname)
                                        txgllamount = txgllineXmlNode.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = txgllname
                                    If txgllamount.Contains("-") Then
                                        If txgllamount.Contains("=") Then
                                            Dim spanname() As String = txgllamount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = spanname(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = txgllamount.Replace("-", "")
                                        End If
                                    Else
                                        If txgllamount.Contains("=") Then
                                            Dim spanname() As String = txgllamount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = spanname(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = txgllamount
                                        End If
                                    End If
                                End If

                                txgllinecount += 1
                            Next
                        Catch ex As Exception

                        End Try

                        ''Remove Data for which cash list not found
                        Try
                            ' ArrayList.Contains compares with String.Equals, so the match is
                            ' exact and case-sensitive. "cash" or "Cash Account" does not keep a
                            ' voucher. Rows are only ever appended, so removing rowcounttxgl rows
                            ' from the end removes exactly this voucher's rows. For example, a
                            ' voucher with three entries and no "Cash" loses its three rows.
                            If LedAryList.Contains("Cash") Then
                            Else
                                For i As Integer = 1 To rowcounttxgl
                                    DGV_DisplayExt.Rows.RemoveAt(DGV_DisplayExt.Rows.Count - 1)
                                Next
                            End If

                        Catch ex As Exception

                        End Try
                    Next


                Catch ex As Exception
                    ' The message shows the escaped name, for example with "&amp;". After it the
                    ' loop goes on to the next ledger, and rows already added for this ledger stay
                    ' in the grid.
                    MessageBox.Show("Error reading " & Ledger & " Transactions: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Try
            Next

            Try
                ' This pass runs once over all gathered rows. In column 4 every "-" is dropped,
                ' and then any character other than a digit or "." is removed. For example, "₹
                ' 1,234.50" becomes "1234.50", so thousands separators are gone too.
                For TAB As Integer = 0 To DGV_DisplayExt.Rows.Count - 1
                    If DGV_DisplayExt.Rows(TAB).Cells(4).Value IsNot Nothing Then
                        DGV_DisplayExt.Rows(TAB).Cells(4).Value = DGV_DisplayExt.Rows(TAB).Cells(4).Value.ToString.Replace("-", "")
                        Dim sg As String = CStr(DGV_DisplayExt.Rows(TAB).Cells(4).Value)
                        If sg <> Nothing Then
                            Dim separators As String = sg
                            ' The loop walks the original text held in separators while sg loses
                            ' characters. Replace drops every copy of a character at once, so
                            ' later repeats of that character find nothing left to remove.
                            For Each c As Char In separators
                                Select Case c
                                    Case "."c
                                    Case "0"c To "9"c

                                    Case Else
                                        sg = sg.Replace(c, String.Empty)
                                End Select
                            Next
                        End If
                        DGV_DisplayExt.Rows(TAB).Cells(4).Value = sg

                    End If

                    ' Column 5 gets the same digit-and-dot filter, and a "-" is removed there
                    ' because it is not a digit. A cell holding "" is written back unchanged,
                    ' because "" equals Nothing in this comparison.
                    If DGV_DisplayExt.Rows(TAB).Cells(5).Value IsNot Nothing Then
                        Dim sg As String = CStr(DGV_DisplayExt.Rows(TAB).Cells(5).Value)
                        If sg <> Nothing Then
                            Dim separators As String = sg
                            For Each c As Char In separators
                                Select Case c
                                    Case "."c
                                    Case "0"c To "9"c

                                    Case Else
                                        sg = sg.Replace(c, String.Empty)
                                End Select
                            Next
                        End If
                        DGV_DisplayExt.Rows(TAB).Cells(5).Value = sg
                    End If
                Next
            Catch ex As Exception

            End Try

            ' These alignments apply to the grid on the form only. The sheet's alignment is set on
            ' its own further down.
            DGV_DisplayExt.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_DisplayExt.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            GlobalVariable1.GFName = "CashTransUnsecuredLoans"
            ' With no rows, a sheet saying "No Records Found" is written and Exit Sub leaves the
            ' method. The temp-file deletion, FreezeHeaderRow, HormoniseColName and EmpRow below
            ' do not run in this case.
            If (DGV_DisplayExt.RowCount = 0) Then

                GlobalVariable1.EndProgressBar()
                Try
                    ' Worksheets.Add activates the new sheet, so the ActiveSheet calls that follow
                    ' act on it. If ListOfSheetNames or the rename throws, the sheet keeps the
                    ' name Excel gave it.
                    Dim AWB = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                    Dim sheetname As String = "CashTransUnsecuredLoans"
                    Try
                        SheetFileName = GlobalVariable1.ListOfSheetNames(sheetname)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
                    Catch ex As Exception

                    End Try
                    ' Selection is still the whole sheet when Bold is set, so bold applies to
                    ' every cell, including A1.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception

                End Try
                Exit Sub
            End If

            ' The data sheet is placed after whichever sheet is active at this moment and becomes
            ' the active sheet itself.
            Dim AWorksheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim sheetname1 As String = "CashTransUnsecuredLoans"
            Try
                SheetFileName = GlobalVariable1.ListOfSheetNames(sheetname1)
                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
            Catch ex As Exception

            End Try
            Try
                GlobalVariable1.Delimiters()
            Catch ex As Exception

            End Try
            ' Row 1 gets the grid's column header texts, one sheet column per grid column, in the
            ' same order.
            For c As Integer = 0 To DGV_DisplayExt.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, c + 1) = DGV_DisplayExt.Columns(c).HeaderText.ToString
            Next

            Dim X = Globals.ThisAddIn.Application.ActiveSheet
            Dim objMissingX As Object = System.Reflection.Missing.Value
            Dim objectX = X
            objectX.Range("A1", objMissingX).EntireRow.Font.Bold = True
            ' Headers are left out of the copy because row 1 already holds them. The grid's text
            ' is tab-separated, one line per row, and is pasted starting at A3, so row 2 stays
            ' empty. Setting the clipboard replaces whatever the user had copied.
            DGV_DisplayExt.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            DGV_DisplayExt.SelectAll()
            Dim ss1 As String = TryCast(DGV_DisplayExt.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
            System.Windows.Forms.Clipboard.SetText(ss1, TextDataFormat.UnicodeText)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A3").Select()
            Globals.ThisAddIn.Application.ActiveSheet.Paste()
            objectX = Nothing
            releaseObject1(X)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            ' FreezePanes freezes the rows above the selection, so selecting row 2 keeps the
            ' header row in view while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True


            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            ' Each used column is autofitted and then held to a width of 80. A column that hits
            ' the cap also gets wrap text, so long names and narration grow taller instead of
            ' wider.
            For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select()
            Next
            Try
                ' Cells(1, 4), (1, 5) and (1, 6) are columns D, E and F. Together with A, these
                ' hold the date, voucher number and both amounts, which end up right-aligned.
                ' Column A was set left above, and this later step leaves it right-aligned.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 1).select()
            Catch ex As Exception

            End Try

            Try
                ' Columns E and F hold the two amount columns, grid indices 4 and 5, so the Comma
                ' number style applies only to amounts.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            GlobalVariable1.EndProgressBar()
            Try
                ' The temporary file from the fallback load is removed only here. Runs that end
                ' early, with no rows or on a connection error, leave it in place.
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
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
        Catch ex As Exception
            ' After a failure, screen updating and alerts are turned back on so Excel does not
            ' stay frozen and silent. No message is shown on this path.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
        Try
            ' EmpRow runs after the outer Try whether or not it failed, but not after the Exit Sub
            ' paths above.
            EmpRow()
        Catch ex As Exception

        End Try
    End Sub
End Class
