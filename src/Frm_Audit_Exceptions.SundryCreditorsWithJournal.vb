' Builds an audit worksheet listing every voucher posted to the ledgers in
' Ary_SundryCreditorsLedgers, which SundryCreditors4Ledgers fills from an ODBC query and must run
' first. For each name the method escapes the name for XML and keeps it in the Ledger field. It
' places the name in GlobalVariable1.RequestXML, calls GlobalVariable1.Response_TallyRequest, and
' parses the returned text into DGV_CashDetails, giving at least one row per voucher and one row
' per ledger entry. After all ledgers, Debit and Credit are cut down to digits and dots. A
' worksheet is then added after the active one, and the grid is pasted into it through the
' clipboard, or "No Records Found" is written when no row was made. The grid, the Ledger field,
' SheetFileName and several GlobalVariable1 members are state shared with other code of the form
' and add-in.
Imports System.Text
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Core
Imports Newtonsoft.Json
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.Windows.Forms.DataVisualization.Charting
Imports Microsoft.Win32.TaskScheduler

Partial Public Class Frm_Audit_Exceptions
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes no arguments and returns nothing; its results are the rows left in DGV_CashDetails and
    ''' the new worksheet. Most failures are swallowed by local Try blocks, so a ledger that fails
    ''' to parse usually loses only its own rows. An exception while building or sending a request
    ''' ends the whole run with a message.
    ''' </summary>
    Private Sub SundryCreditorsWithJournal()
        ' On the normal path neither flag is set back to True anywhere in this method. Only the
        ' outer Catch restores both, and the request-error return restores only ScreenUpdating.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' DataSource is cleared first because Rows.Clear throws on a data-bound grid. Rows then
        ' build up across all ledgers of this run only.
        DGV_CashDetails.DataSource = Nothing
        DGV_CashDetails.Rows.Clear()
        Try
            ' This is the only start of the progress bar in this method. EndProgressBar is called
            ' after each ledger's request and again at several exits, and nothing restarts the bar
            ' inside the loop.
            GlobalVariable1.StartProgressBar1()
            Dim str As String = Nothing
            ' RequestXML is reset only here, before the loop. Inside the loop it is overwritten
            ' only when one of the two source buttons is checked. With neither checked, it stays
            ' Nothing for the first ledger and keeps the previous ledger's request afterwards.
            GlobalVariable1.RequestXML = Nothing
            ' Ledger is not a local variable. After the loop it holds the last name in its escaped
            ' form.
            For Each itm In Ary_SundryCreditorsLedgers
                ' List items are objects, hence ToString. The escaped form kept in Ledger is what
                ' goes into the request, the progress text and the response repair. The error
                ' message at the end of the loop body uses the unescaped itm instead.
                Ledger = itm.ToString

                ' Each check below runs in turn, so every listed character the name contains is
                ' converted. The ampersand must become "&amp;" because the name is pasted
                ' unescaped into the request XML. The accented letters become their XML numeric
                ' character references, so "Â" is sent as "&#194;".
                If Ledger.Contains("&") Then
                    Try
                        ' For example, "Rao & Sons" becomes "Rao &amp; Sons". This step has to
                        ' come before every later step, because each of them inserts a reference
                        ' starting with "&". Run after them, it would turn "&#194;" into
                        ' "&amp;#194;".
                        Ledger = Ledger.Replace("&", "&amp;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains(Chr(34)) Then
                    Try
                        ' The quote is dropped rather than escaped because the name is later
                        ' wrapped in literal double quotes inside CHILDOF, where an inner quote
                        ' would close the quoted name early; a name written as A"B Ltd is sent as
                        ' AB Ltd.
                        Ledger = Ledger.Replace(Chr(34), "")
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
                ' Lower-case letters need their own checks because String.Contains and
                ' String.Replace with string arguments compare ordinally, so the upper-case steps
                ' above leave "â" untouched.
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
                ' Angle brackets are escaped after the ampersand step, so the "&" they introduce
                ' is not escaped again. For example, "A<B>" becomes "A&lt;B&gt;". Unlike the steps
                ' above, this runs without a Contains test.
                Ledger = Ledger.Replace("<", "&lt;").Replace(">", "&gt;")

                ' Any exception raised while building the request or inside Response_TallyRequest
                ' lands in this block's Catch, which ends the whole method and does not skip just
                ' one ledger.
                Try
                    '------Request Body to Tally 
                    If Rb_TallyGateway.Checked = True Then
                        ' The date range runs from 1 April of gReMinVal to 31 March of gReMaxVal.
                        ' For example 2022 and 2023 give "01/04/2022" to "31/03/2023"; the dates
                        ' are sent inside double quotes.
                        GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>Vouchers of Party</ID></HEADER><BODY><DESC><STATICVARIABLES><EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=""Date"">""01/04/" & GlobalVariable1.gReMinVal & """</SVFROMDATE><SVTODATE TYPE=""Date"">""31/03/" & GlobalVariable1.gReMaxVal & """</SVTODATE></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No""><TYPE>VOUCHERS:LEDGER</TYPE><CHILDOF>""" & Ledger & """</CHILDOF><FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                    ElseIf Rb_Custom.Checked = True Then
                        ' This is exactly the same request text as the gateway branch; which of
                        ' the two buttons is checked changes nothing in what is built.
                        GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>Vouchers of Party</ID></HEADER><BODY><DESC><STATICVARIABLES><EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=""Date"">""01/04/" & GlobalVariable1.gReMinVal & """</SVFROMDATE><SVTODATE TYPE=""Date"">""31/03/" & GlobalVariable1.gReMaxVal & """</SVTODATE></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No""><TYPE>VOUCHERS:LEDGER</TYPE><CHILDOF>""" & Ledger & """</CHILDOF><FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                    End If
                    ' str is cleared first, so the text that Response_TallyRequest returns is the
                    ' only input to the repair and parsing below.
                    str = Nothing
                    str = GlobalVariable1.Response_TallyRequest()
                    ' If str is Nothing, the first Replace in the chain throws. This Try swallows
                    ' it, so the Nothing reaches the empty-response check below unchanged.
                    Try
                        If Ledger.Contains("&#194;") Then
                            Try
                                str = str.Replace("?", "Â")
                            Catch ex As Exception
                            End Try
                            Try
                                str = str.Replace("�", "Â")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#264;") Then
                            Try
                                str = str.Replace("?", "Ĉ")
                            Catch ex As Exception

                            End Try
                            Try
                                str = str.Replace("�", "Ĉ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#202;") Then
                            Try
                                str = str.Replace("?", "Ê")
                            Catch ex As Exception

                            End Try
                            Try
                                str = str.Replace("�", "Ê")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#284;") Then
                            Try
                                str = str.Replace("?", "Ĝ")
                            Catch ex As Exception

                            End Try
                            Try
                                str = str.Replace("�", "Ĝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#292;") Then
                            Try
                                str = str.Replace("?", "Ĥ")
                            Catch ex As Exception

                            End Try
                            Try
                                str = str.Replace("�", "Ĥ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#206;") Then
                            Try
                                str = str.Replace("?", "Î")
                            Catch ex As Exception

                            End Try
                            Try
                                str = str.Replace("�", "Î")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#308;") Then
                            Try
                                str = str.Replace("?", "Ĵ")
                            Catch ex As Exception

                            End Try
                            Try
                                str = str.Replace("�", "Ĵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#212;") Then
                            Try
                                str = str.Replace("?", "Ô")
                            Catch ex As Exception

                            End Try
                            Try
                                str = str.Replace("�", "Ô")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#348;") Then
                            Try
                                str = str.Replace("?", "Ŝ")
                            Catch ex As Exception

                            End Try
                            Try
                                str = str.Replace("�", "Ŝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#219;") Then
                            Try
                                str = str.Replace("?", "Û")
                            Catch ex As Exception

                            End Try
                            Try
                                str = str.Replace("�", "Û")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#372;") Then
                            Try
                                str = str.Replace("?", "Ŵ")
                            Catch ex As Exception

                            End Try
                            Try
                                str = str.Replace("�", "Ŵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#374;") Then
                            Try
                                str = str.Replace("?", "Ŷ")
                            Catch ex As Exception

                            End Try
                            Try
                                str = str.Replace("�", "Ŷ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#7824;") Then
                            Try
                                str = str.Replace("?", "Ẑ")
                            Catch ex As Exception

                            End Try
                            Try
                                str = str.Replace("�", "Ẑ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#226;") Then
                            Try
                                str = str.Replace("?", "â")
                            Catch ex As Exception

                            End Try
                            Try
                                str = str.Replace("�", "â")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#265;") Then
                            Try
                                str = str.Replace("?", "ĉ")
                            Catch ex As Exception

                            End Try
                            Try
                                str = str.Replace("�", "ĉ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#234;") Then
                            Try
                                str = str.Replace("?", "ê")
                            Catch ex As Exception

                            End Try
                            Try
                                str = str.Replace("�", "ê")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#285;") Then
                            Try
                                str = str.Replace("?", "ĝ")
                            Catch ex As Exception

                            End Try
                            Try
                                str = str.Replace("�", "ĝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#293;") Then
                            Try
                                str = str.Replace("?", "ĥ")
                            Catch ex As Exception

                            End Try
                            Try
                                str = str.Replace("�", "ĥ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#238;") Then
                            Try
                                str = str.Replace("?", "î")
                            Catch ex As Exception

                            End Try
                            Try
                                str = str.Replace("�", "î")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#309;") Then
                            Try
                                str = str.Replace("?", "ĵ")
                            Catch ex As Exception

                            End Try
                            Try
                                str = str.Replace("�", "ĵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#244;") Then
                            Try
                                str = str.Replace("?", "ô")
                            Catch ex As Exception

                            End Try
                            Try
                                str = str.Replace("�", "ô")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#349;") Then
                            Try
                                str = str.Replace("?", "ŝ")
                            Catch ex As Exception

                            End Try
                            Try
                                str = str.Replace("�", "ŝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#251;") Then
                            Try
                                str = str.Replace("?", "û")
                            Catch ex As Exception

                            End Try
                            Try
                                str = str.Replace("�", "û")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#373;") Then
                            Try
                                str = str.Replace("?", "ŵ")
                            Catch ex As Exception

                            End Try
                            Try
                                str = str.Replace("�", "ŵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#375;") Then
                            Try
                                str = str.Replace("?", "ŷ")
                            Catch ex As Exception

                            End Try
                            Try
                                str = str.Replace("�", "ŷ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#7825;") Then
                            Try
                                str = str.Replace("?", "ẑ")
                            Catch ex As Exception

                            End Try
                            Try
                                str = str.Replace("�", "ẑ")
                            Catch ex As Exception

                            End Try
                        Else
                            ' With no accented reference in the name, every "?" in the response is
                            ' removed instead of replaced.
                            str = str.Replace("?", "")
                        End If
                    Catch ex As Exception

                    End Try

                    '----Tally Request Sending to Tally and Receive Response
                    Try
                        GlobalVariable1.HttpReplace()
                    Catch ex As Exception

                    End Try
                Catch ex As Exception
                    ' Returning here skips the remaining ledgers, the sheet output, and the EmpRow
                    ' and AutoFilter calls at the end.
                    GlobalVariable1.EndProgressBar()
                    MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Return
                End Try
                Try
                    ' Runs again after the request block, whether or not the call inside that
                    ' block succeeded; failures here are ignored as well.
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try
                GlobalVariable1.EndProgressBar()
                ' The message shows the escaped name, so a ledger called "Rao & Sons" appears as
                ' "Rao &amp; Sons" in this text.
                WINCER_PF.processThread.Show("Extracting " + Ledger + " Transactions...Please wait...")
                ' In VB an empty string equals Nothing, so an empty response also lands here.
                ' This ledger is skipped and the run goes on with the next one.
                If str = Nothing Then
                    GlobalVariable1.EndProgressBar()
                    Continue For
                Else
                    ' The alternation tries "&#13;&#10;" first, so a CR/LF pair is removed as one
                    ' match. For example "A&#13;&#10;B" becomes "AB". Removing "&quot;" drops
                    ' quote marks from text values before parsing.
                    Const pattern_1 As String = "&#13;&#10;|&#10;|&#13;|&quot;"
                    ' The pattern matches the literal character references in the raw response
                    ' text. It has to run before Load, because after parsing these would already
                    ' be real line breaks and quote marks.
                    Dim rgx_1 = New System.Text.RegularExpressions.Regex(pattern_1, System.Text.RegularExpressions.RegexOptions.Compiled)
                    Try
                        str = rgx_1.Replace(str, "")
                    Catch ex As Exception

                    End Try
                    Try
                        ' Character 5 is not allowed in XML 1.0, so it is turned into a space
                        ' before Load sees it.
                        str = str.Replace(Chr(5), " ")
                    Catch ex As Exception

                    End Try
                    Try
                        ' A new XmlDocument is made for each ledger, so nodes from one ledger's
                        ' response are never mixed with another's.
                        Dim xdoc As New Xml.XmlDocument
                        Dim xnode As Xml.XmlNodeList
                        Try
                            ' When the text does not parse, the fallback file at this fixed path
                            ' is loaded instead. If that load also fails, the outer catch names this
                            ' ledger in a message and it contributes no rows.
                            xdoc.Load(New IO.StringReader(str))
                        Catch ex As Exception

                            ' Export DB XML file in User defined folder
                            GetNewXMLFile(str)
                            ' GetNewXMLFile is called with the text that failed to parse before
                            ' this load runs. The same fixed path is used for every ledger and is
                            ' deleted only near the end of the sheet-output branch.
                            xdoc.Load(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                        End Try
                        ' This absolute path selects only VOUCHER nodes directly under
                        ' ENVELOPE/BODY/DATA/COLLECTION; vouchers nested anywhere else are not
                        ' read.
                        xnode = xdoc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")
                        ' Date, type and number are declared inside this loop, so each voucher
                        ' starts from empty values and nothing carries over from the voucher
                        ' before it. When DATE is empty, VchDate1 stays Nothing and the date cell
                        ' is left empty.
                        For Each n1 As Xml.XmlNode In xnode
                            Dim VchDate As String = ""
                            Dim vchType As String = ""
                            Dim VchNo As String = ""
                            Dim VchDate1 As String = Nothing
                            Try
                                ' If DATE is missing, InnerText on Nothing throws and the two
                                ' lookups after it never run. A missing DATE therefore also leaves
                                ' type and number empty.
                                VchDate = n1.SelectSingleNode("DATE").InnerText
                                vchType = n1.SelectSingleNode("VOUCHERTYPENAME").InnerText
                                VchNo = n1.SelectSingleNode("VOUCHERNUMBER").InnerText
                            Catch ex As Exception
                            End Try
                            Try
                                ' DATE is read as yyyymmdd. For example "20230415" becomes "15 " &
                                ' getMonthName("04") & " 2023". The CType to Date only acts as a
                                ' check; its result is overwritten on the next line. When it
                                ' fails, the Catch builds the same text anyway.
                                If VchDate IsNot Nothing And Not VchDate = "" Then
                                    VchDate1 = CType(String.Concat(VchDate.Substring(6, 2), "/", VchDate.Substring(4, 2), "/", VchDate.Substring(0, 4)), Date)
                                    VchDate1 = VchDate.Substring(6, 2) & " " & getMonthName(VchDate.Substring(4, 2)) & " " & VchDate.Substring(0, 4)
                                End If
                            Catch ex As Exception
                                ' A DATE shorter than 8 characters makes Substring throw here. The
                                ' exception escapes to the catch around the parse, so that voucher
                                ' and the rest of this ledger's vouchers add no further rows.
                                VchDate1 = VchDate.Substring(6, 2) & " " & getMonthName(VchDate.Substring(4, 2)) & " " & VchDate.Substring(0, 4)
                            End Try
                            Try
                                DGV_CashDetails.Refresh()
                                ' Rows.Add throws on a grid with no columns, so the six columns
                                ' are set before each add. The order is 0 date, 1 ledger, 2
                                ' voucher type, 3 number, 4 debit, 5 credit.
                                DGV_CashDetails.ColumnCount = 6
                            Catch ex As Exception
                            End Try
                            DGV_CashDetails.Rows.Add()
                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(0).Value = VchDate1
                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(2).Value = vchType
                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(3).Value = VchNo
                            ' The counter i runs across all three entry lists of a voucher. Only
                            ' the first entry found in any of them fills the row added above.
                            ' Every later entry adds a new row that repeats date, type and number.
                            ' A voucher with no entries keeps one row with ledger, debit and
                            ' credit empty.
                            Dim ledgerNodes As Xml.XmlNodeList = n1.SelectNodes("LEDGERENTRIES.LIST")
                            Dim i As Integer = 0
                            ' Only LEDGERENTRIES.LIST children directly under the voucher are read
                            ' here. An exception in this loop, outside its inner Try, is not
                            ' caught inside the voucher loop. It jumps to the catch that reports
                            ' the ledger, dropping that ledger's remaining vouchers. The two later
                            ' lists each have their own Try.
                            For Each n As Xml.XmlNode In ledgerNodes

                                If i = 0 Then
                                    Dim LedName As String = ""
                                    Dim ledAmount As String = ""

                                    Try
                                        ' If LEDGERNAME is missing, InnerText on Nothing throws
                                        ' before AMOUNT is read, so both stay empty. An empty
                                        ' amount has no "-", so it goes to Credit as an empty
                                        ' string.
                                        LedName = n.SelectSingleNode("LEDGERNAME").InnerText
                                        ledAmount = n.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(1).Value = LedName
                                    ' The side is decided by any "-" anywhere in the amount text:
                                    ' with one the value goes to Debit (column 4), without one to
                                    ' Credit (column 5). Both columns hold magnitudes only, so the
                                    ' side lives in the column and never in a sign.
                                    If ledAmount.Contains("-") Then
                                        If ledAmount.Contains("=") Then
                                            ' Only the text between the first and second "=" is
                                            ' kept. For example "X=-₹ 1,200.00" gives "-₹
                                            ' 1,200.00", then "1,200.00" here, and "1200.00" after
                                            ' the cleanup pass below.
                                            Dim bal10() As String = ledAmount.Split("=")
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = bal10(1).Replace("-₹ ", "")
                                        Else
                                            ' Example: "-1500.00" has no "=", so the "-" is
                                            ' removed and Debit gets "1500.00".
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = ledAmount.Replace("-", "")
                                        End If

                                    Else
                                        If ledAmount.Contains("=") Then
                                            Dim bal11() As String = ledAmount.Split("=")
                                            ' For example "X= ₹ 500.00" splits to " ₹ 500.00" and
                                            ' becomes "500.00". A credit without "=" is copied as
                                            ' it stands and cleaned only by the final pass.
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = bal11(1).Replace(" ₹ ", "")
                                        Else
                                            ' Example: "2500.00" is copied unchanged to Credit. A
                                            ' value such as "₹ 2,500.00" is reduced to "2500.00"
                                            ' only by the pass after the ledger loop.
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = ledAmount
                                        End If
                                    End If
                                Else
                                    Try
                                        DGV_CashDetails.Refresh()
                                        DGV_CashDetails.ColumnCount = 6
                                    Catch ex As Exception
                                    End Try
                                    ' From the second entry on, a new row is added and filled in
                                    ' full. The first-entry branch above never adds a row, because
                                    ' the voucher's own row already exists.
                                    DGV_CashDetails.Rows.Add()
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(0).Value = VchDate1
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(2).Value = vchType
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(3).Value = VchNo

                                    Dim LedName As String = ""
                                    Dim ledAmount As String = ""
                                    Try
                                        LedName = n.SelectSingleNode("LEDGERNAME").InnerText
                                        ledAmount = n.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(1).Value = LedName
                                    ' This applies the same Debit and Credit rules as for the
                                    ' first entry: any "-" sends the amount to column 4, otherwise
                                    ' it goes to column 5.
                                    If ledAmount.Contains("-") Then
                                        If ledAmount.Contains("=") Then
                                            Dim bal10() As String = ledAmount.Split("=")
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = bal10(1).Replace("-₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = ledAmount.Replace("-", "")
                                        End If

                                    Else
                                        If ledAmount.Contains("=") Then
                                            Dim bal11() As String = ledAmount.Split("=")
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = bal11(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = ledAmount
                                        End If
                                    End If
                                End If
                                i = i + 1
                            Next
                            ' This list and the inventory list below each sit in their own Try. A
                            ' failure inside one stops only the rest of that list, and the voucher
                            ' loop goes on with the next list or voucher.
                            Try

                                ' i is not reset, so entries here continue the count from
                                ' LEDGERENTRIES.LIST. A voucher with 2 entries there and 3 here
                                ' gives 5 rows. Only when the first list is empty does the first
                                ' entry here fill the voucher's own row.
                                Dim ledgerNodes_All As Xml.XmlNodeList = n1.SelectNodes("ALLLEDGERENTRIES.LIST")
                                For Each n As Xml.XmlNode In ledgerNodes_All

                                    If i = 0 Then
                                        Dim LedName As String = ""
                                        Dim ledAmount As String = ""

                                        Try
                                            LedName = n.SelectSingleNode("LEDGERNAME").InnerText
                                            ledAmount = n.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception

                                        End Try
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(1).Value = LedName
                                        If ledAmount.Contains("-") Then
                                            If ledAmount.Contains("=") Then
                                                Dim bal10() As String = ledAmount.Split("=")
                                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = bal10(1).Replace("-₹ ", "")
                                            Else
                                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = ledAmount.Replace("-", "")
                                            End If

                                        Else
                                            If ledAmount.Contains("=") Then
                                                Dim bal11() As String = ledAmount.Split("=")
                                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = bal11(1).Replace(" ₹ ", "")
                                            Else
                                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = ledAmount
                                            End If
                                        End If
                                    Else
                                        Try
                                            DGV_CashDetails.Refresh()
                                            DGV_CashDetails.ColumnCount = 6
                                        Catch ex As Exception
                                        End Try
                                        DGV_CashDetails.Rows.Add()
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(0).Value = VchDate1
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(2).Value = vchType
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(3).Value = VchNo

                                        Dim LedName As String = ""
                                        Dim ledAmount As String = ""
                                        Try
                                            LedName = n.SelectSingleNode("LEDGERNAME").InnerText
                                            ledAmount = n.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception

                                        End Try
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(1).Value = LedName
                                        If ledAmount.Contains("-") Then
                                            If ledAmount.Contains("=") Then
                                                Dim bal10() As String = ledAmount.Split("=")
                                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = bal10(1).Replace("-₹ ", "")
                                            Else
                                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = ledAmount.Replace("-", "")
                                            End If

                                        Else
                                            If ledAmount.Contains("=") Then
                                                Dim bal11() As String = ledAmount.Split("=")
                                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = bal11(1).Replace(" ₹ ", "")
                                            Else
                                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = ledAmount
                                            End If
                                        End If
                                    End If
                                    i = i + 1
                                Next
                            Catch ex As Exception

                            End Try

                            Try

                                ' This reads the accounting allocations nested under each
                                ' inventory entry and continues the same count. A posting that
                                ' appears in more than one of the three lists gives a row for each
                                ' appearance, because no step compares them.
                                Dim ledgerNodes_All_inventory As Xml.XmlNodeList = n1.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                                For Each n As Xml.XmlNode In ledgerNodes_All_inventory

                                    If i = 0 Then
                                        Dim LedName As String = ""
                                        Dim ledAmount As String = ""

                                        Try
                                            LedName = n.SelectSingleNode("LEDGERNAME").InnerText
                                            ledAmount = n.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception

                                        End Try
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(1).Value = LedName
                                        If ledAmount.Contains("-") Then
                                            If ledAmount.Contains("=") Then
                                                Dim bal10() As String = ledAmount.Split("=")
                                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = bal10(1).Replace("-₹ ", "")
                                            Else
                                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = ledAmount.Replace("-", "")
                                            End If

                                        Else
                                            If ledAmount.Contains("=") Then
                                                Dim bal11() As String = ledAmount.Split("=")
                                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = bal11(1).Replace(" ₹ ", "")
                                            Else
                                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = ledAmount
                                            End If
                                        End If
                                    Else
                                        Try
                                            DGV_CashDetails.Refresh()
                                            DGV_CashDetails.ColumnCount = 6
                                        Catch ex As Exception
                                        End Try
                                        DGV_CashDetails.Rows.Add()
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(0).Value = VchDate1
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(2).Value = vchType
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(3).Value = VchNo

                                        Dim LedName As String = ""
                                        Dim ledAmount As String = ""
                                        Try
                                            LedName = n.SelectSingleNode("LEDGERNAME").InnerText
                                            ledAmount = n.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception

                                        End Try
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(1).Value = LedName
                                        If ledAmount.Contains("-") Then
                                            If ledAmount.Contains("=") Then
                                                Dim bal10() As String = ledAmount.Split("=")
                                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = bal10(1).Replace("-₹ ", "")
                                            Else
                                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = ledAmount.Replace("-", "")
                                            End If

                                        Else
                                            If ledAmount.Contains("=") Then
                                                Dim bal11() As String = ledAmount.Split("=")
                                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = bal11(1).Replace(" ₹ ", "")
                                            Else
                                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = ledAmount
                                            End If
                                        End If
                                    End If
                                    i = i + 1
                                Next
                            Catch ex As Exception

                            End Try
                        Next
                    Catch ex As Exception
                        ' The message uses itm rather than Ledger, so it shows the name as fetched
                        ' and not its escaped form. The loop then moves on to the next ledger.
                        MessageBox.Show("Error in reading " & itm.ToString & " transactions: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End Try
                End If
            Next
            Try
                ' This pass runs over every row from every ledger. It keeps only digits and "." in
                ' Debit and Credit, so separators, currency signs, spaces and letters all go. For
                ' example "₹ 1,200.50" becomes "1200.50". An empty cell counts as Nothing in VB
                ' string comparison, so its loop is skipped.
                For i = 0 To DGV_CashDetails.Rows.Count - 1
                    ' A cell never written stays Nothing and is skipped. A cell written with an
                    ' empty string passes this test and is then stopped by the inner check.
                    If DGV_CashDetails.Rows(i).Cells(4).Value IsNot Nothing Then
                        DGV_CashDetails.Rows(i).Cells(4).Value = DGV_CashDetails.Rows(i).Cells(4).Value.ToString().Replace("-", "")
                        Dim debitnumeric As String = DGV_CashDetails.Rows(i).Cells(4).Value
                        If Not (debitnumeric = Nothing) Then
                            ' For Each walks the characters of the string as it was at the start
                            ' of the loop. Each Replace removes every copy of that character at
                            ' once, so reassigning debitnumeric inside the loop does not change
                            ' what is visited.
                            For Each c As Char In debitnumeric
                                Select Case c
                                    ' Example: in "1,200.50" the comma is dropped, giving
                                    ' "1200.50". A comma used as a decimal mark, as in "1,5",
                                    ' gives "15", and several dots are all kept.
                                    Case "."c, "0"c To "9"c
                                    Case Else
                                        debitnumeric = debitnumeric.Replace(c, String.Empty)
                                End Select
                            Next
                        End If
                        DGV_CashDetails.Rows(i).Cells(4).Value = debitnumeric
                    End If

                    If DGV_CashDetails.Rows(i).Cells(5).Value IsNot Nothing Then
                        Dim creditnumeric As String = DGV_CashDetails.Rows(i).Cells(5).Value
                        If Not (creditnumeric = Nothing) Then
                            ' This is the same filter as for Debit. A "-" in a credit cell is also
                            ' removed here, since it is neither a digit nor a dot.
                            For Each c As Char In creditnumeric
                                Select Case c
                                    Case "."c, "0"c To "9"c
                                    Case Else
                                        creditnumeric = creditnumeric.Replace(c, String.Empty)
                                End Select
                            Next
                        End If
                        DGV_CashDetails.Rows(i).Cells(5).Value = creditnumeric
                    End If
                Next
            Catch ex As Exception

            End Try
            ' This right-aligns Debit and Credit only in the form's grid. The clipboard text
            ' carries no alignment, so the worksheet is aligned separately below.
            DGV_CashDetails.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_CashDetails.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            ' GFName is set before the branch, so it holds this name whether or not any row was
            ' found.
            GlobalVariable1.GFName = "SundryCreditorsLedgers"
            ' A count of zero means no ledger produced a voucher row.
            If DGV_CashDetails.RowCount = 0 Then
                GlobalVariable1.EndProgressBar()
                Try
                    Dim xlWB As Object
                    ' The second argument of Worksheets.Add is After, so the new sheet is placed
                    ' right after the active one and becomes the active sheet.
                    xlWB = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                    Dim sheetName As String = "SundryCreditorsLedgers"
                    Try
                        ' If the name lookup or the rename fails, the error is ignored and the
                        ' sheet keeps the default name Excel gave it.
                        SheetFileName = GlobalVariable1.ListOfSheetNames(sheetName)
                        Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
                    Catch
                    End Try
                    ' Because the whole sheet stays selected, the bold on Selection applies to
                    ' every cell, not only A1.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    ' This is written after the whole sheet was cleared, so A1 is the only filled
                    ' cell.
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    ' Both returns in this branch skip the EmpRow and AutoFilter calls at the end
                    ' of the method.
                    Return
                Catch ex As Exception
                End Try
                Return
            Else
                Dim xlWB As Object
                ' The sheet is created and named the same way as in the no-records branch. The new
                ' sheet is active, and every ActiveSheet call below works on it.
                xlWB = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim sheetName As String = "SundryCreditorsLedgers"
                Try
                    ' SheetFileName is not a local variable, so the name returned by
                    ' ListOfSheetNames stays available after this method ends.
                    SheetFileName = GlobalVariable1.ListOfSheetNames(sheetName)
                    Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
                Catch
                End Try
                Try
                    GlobalVariable1.Delimiters()
                Catch ex As Exception

                End Try
                ' Row 1 gets the grid header text here. Row 2 stays empty because the data is
                ' pasted from A3.
                For i = 0 To DGV_CashDetails.Columns.Count - 1
                    ' Header cells take the grid columns' HeaderText, so renaming a grid column
                    ' changes the sheet header. The next block bolds row 1.
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = DGV_CashDetails.Columns(i).HeaderText.ToString
                Next
                Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim misValue As Object = System.Reflection.Missing.Value
                With xlWorkSheet
                    ' Range with a Missing second argument refers to the single cell A1, and
                    ' EntireRow widens it to all of row 1.
                    .Range("A1", misValue).EntireRow.Font.Bold = True
                    ' Header text is left out of the copy because row 1 already holds the headers.
                    DGV_CashDetails.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    ' Both ClipboardCopyMode and SelectAll change the grid's own state: afterwards
                    ' every grid cell stays selected, and the copy mode stays without header text.
                    DGV_CashDetails.SelectAll()
                    ' GetClipboardContent returns the selected cells as a DataObject. Asking it
                    ' for UnicodeText gives one line per row with cells separated by tabs. TryCast
                    ' yields Nothing if that format is absent.
                    Dim str1 As String = TryCast(DGV_CashDetails.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                    ' This replaces the user's clipboard with the grid as tab-separated Unicode
                    ' text. Pasting it lets Excel split the text into columns and convert the
                    ' numbers.
                    Clipboard.SetText(str1, TextDataFormat.UnicodeText)
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A3").Select()
                    ' Paste without arguments pastes into the active sheet's current selection,
                    ' which is A3, so the first data row lands in row 3.
                    Globals.ThisAddIn.Application.ActiveSheet.Paste()
                End With
                ' xlWorkSheet was only the active sheet under another name; every later step
                ' reaches the sheet again through ActiveSheet.
                releaseObject1(xlWorkSheet)
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                ' These top and left settings cover the whole used range. Row 1's center alignment
                ' and the right alignment of some columns are applied later and override them for
                ' those cells.
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                ' With row 2 selected, FreezePanes keeps row 1 in view while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
                ' Row 1 is centered here. The right-alignment step below selects entire columns A,
                ' D, E and F, so their header cells end up right-aligned.
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                ' Autofit runs again after the alignment and bold changes. The loop after it then
                ' caps any column wider than 80.
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                ' After autofit, any column wider than 80 is capped at 80 and wrapped so long
                ' ledger names stay readable.
                For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select()
                    ' ColumnWidth is read from the whole-column selection made on the line above.
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                    End If

                    ' Selecting the header cell again leaves a single cell selected before the
                    ' next column is tested.
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select()
                Next
                Try
                    ' Change Numeric Column Alignment into Right Side
                    With Globals.ThisAddIn.Application.ActiveSheet
                        ' A2 is selected only to reach column A through entirecolumn. A holds the
                        ' date, D the voucher number, E Debit and F Credit, matching grid columns
                        ' 0, 3, 4 and 5.
                        .Range("A2").Select()
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                        ' Application.Cells refers to the active sheet, so these are columns D, E
                        ' and F of the new sheet.
                        Globals.ThisAddIn.Application.Cells.Item(1, 4).entirecolumn.select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                        Globals.ThisAddIn.Application.Cells.Item(1, 5).entirecolumn.select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                        Globals.ThisAddIn.Application.Cells.Item(1, 6).entirecolumn.select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                        Globals.ThisAddIn.Application.Cells.Item(1, 1).select()
                    End With
                Catch ex1 As Exception
                End Try
                Try
                    ' E and F hold Debit and Credit. The Comma style formats the values Excel
                    ' converted to numbers during the paste.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                GlobalVariable1.EndProgressBar()
                Try
                    ' Only this branch deletes the fallback file. It stays on disk after the
                    ' empty-result path or an early return.
                    If IO.File.Exists(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                        IO.File.Delete(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                    End If
                Catch ex As Exception

                End Try
                GlobalVariable1.FreezeHeaderRow()
                Try
                    GlobalVariable1.HormoniseColName()
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            End If
        Catch ex As Exception
            ' Screen updating and alerts are turned back on here only when an exception escapes
            ' the main block. Control then falls through to EmpRow and AutoFilter.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
        Try
            EmpRow()
        Catch ex As Exception
        End Try
        Try
            ' Application.Range with no sheet refers to the active sheet. In the data branch this
            ' is A1 of the new sheet; after the outer Catch it is A1 of whatever sheet is active
            ' at that moment.
            Globals.ThisAddIn.Application.Range("A1").Select()
            ' With no arguments, Range.AutoFilter toggles the filter arrows on the current region
            ' of A1, so running it on a sheet that already has a filter turns the filter off.
            Globals.ThisAddIn.Application.Selection.AutoFilter()
        Catch ex As Exception
        End Try
    End Sub

End Class
