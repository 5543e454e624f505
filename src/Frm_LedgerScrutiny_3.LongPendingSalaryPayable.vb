' Fetches, for each ledger in Ary_SalaryPayableLedgers, the vouchers posted to it between the two
' date pickers by sending an XML export request to Tally, and writes rows into DGV_DisplayExt, one
' for each ledger entry of each voucher. For each ledger, the name is escaped into the request and
' the reply is patched for lost characters. The reply is then stripped of control characters and
' encoded line breaks and parsed, falling back to test_Db.XML on disk. After the loop, the amount
' columns are cut to digits and points, and the grid reaches a new Excel worksheet through the
' clipboard. RequestXML, Ledger, SheetFileName and GFName are not locals; this method assigns them
' as it goes.
Imports System.Xml
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Security.Cryptography
Imports Microsoft.Office.Interop.Excel
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports System.Reflection
Imports WINCER_PF

Partial Public Class Frm_LedgerScrutiny_3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the whole report in one call with no parameters. All input comes from
    ''' Ary_SalaryPayableLedgers and the two date pickers, and all output goes to the grid and a
    ''' newly added worksheet. Each ledger costs one request and one reply. A failed request ends
    ''' the whole run, while a reply that cannot be read only skips the rest of that ledger after a
    ''' message. Rows from every ledger build up in the same grid, so the sheet holds all ledgers
    ''' together.
    ''' </summary>
    Private Sub LongPendingSalaryPayable()
        ' Screen updating and alerts are switched off for the run, so the many sheet and selection
        ' changes below neither redraw nor prompt. The connection-error exit turns only
        ' ScreenUpdating back on, and the outer catch turns both back on.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False


        ' The grid is unbound before its rows are cleared, because a DataGridView that still has a
        ' DataSource does not let rows be cleared or added by hand, and every row below is added
        ' with Rows.Add.
        DGV_DisplayExt.DataSource = Nothing
        DGV_DisplayExt.Rows.Clear()
        ' Becomes True once the report worksheet exists; the outer catch reads it to decide
        ' whether the closing steps after the Try still run.
        Dim SheetAdded As Boolean = False

        Try
            StartProgressBar1()

            Dim Response As String = Nothing

            ' RequestXML is not a local; it is rebuilt for each ledger just before
            ' Response_TallyRequest, which is called with no arguments.
            RequestXML = Nothing
            ' Ledger is not a local either. It is assigned from the current item and then escaped
            ' in place, so after the chain below it no longer equals the item. The error message
            ' at the end of the loop body uses Ledgers.ToString to show the unescaped name.
            For Each Ledgers As Object In Ary_SalaryPayableLedgers
                Ledger = Ledgers.ToString

                ' Each check below runs in turn, so every listed character found is rewritten. "&"
                ' must become "&amp;" because the name is pasted straight into the request XML.
                ' Double quotes are dropped because the name sits inside literal quotes in
                ' CHILDOF. The reply-side chain checks for the escaped forms written here, so the
                ' two chains must list the same characters in step.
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
                ' Each accented capital or small letter below is swapped for a decimal numeric
                ' character reference of its code point, so a ledger named "Ô Salary" is sent as
                ' "&#212; Salary". The reply-side chain tests for exactly these reference strings.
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
                ' "&" is escaped first and angle brackets last, and the order matters. If "&" were
                ' handled after this line, "&lt;" would turn into "&amp;lt;", and the references
                ' added above would become "&amp;#212;". With this order, a name "A<B & C" becomes
                ' "A&lt;B &amp; C".
                Ledger = Ledger.Replace("<", "&lt;").Replace(">", "&gt;")

                Try
                    ' The request asks for a TDL collection of type VOUCHERS:LEDGER limited to the
                    ' escaped ledger name, with EXPLODEFLAG on and the period taken from the two
                    ' date pickers. Day, month and year are joined with "/" and no zero padding,
                    ' so day 5 of month 3 is sent as "5/3/" plus the four-digit year, inside
                    ' literal double quotes. The FETCH list names the voucher parts read back
                    ' below, among them ALLLEDGERENTRIES.LIST.
                    RequestXML = "<ENVELOPE>" &
                                         "<HEADER>" &
                                         "<VERSION>1</VERSION>" &
                                         "<TALLYREQUEST>Export</TALLYREQUEST>" &
                                         "<TYPE>Collection</TYPE>" &
                                         "<ID>Vouchers of Party</ID>" &
                                         "</HEADER>" &
                                         "<BODY>" &
                                         "<DESC>" &
                                         "<STATICVARIABLES>" &
                                         "<EXPLODEFLAG>Yes</EXPLODEFLAG>" &
                                         "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" &
                                         "<SVFROMDATE TYPE=""Date"">""" & Dtp_StartDate_Ext.Value.Day & "/" & Dtp_StartDate_Ext.Value.Month & "/" & Dtp_StartDate_Ext.Value.Year & """</SVFROMDATE>" & '--------------Replace Starting Date
                                         "<SVTODATE TYPE=""Date"">""" & Dtp_EndDate_Ext.Value.Day & "/" & Dtp_EndDate_Ext.Value.Month & "/" & Dtp_EndDate_Ext.Value.Year & """</SVTODATE>" & '--------------Replace Ending Date
                                         "</STATICVARIABLES>" &
                                         "<TDL>" &
                                         "<TDLMESSAGE>" &
                                         "<COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No"">" &
                                         "<TYPE>VOUCHERS:LEDGER</TYPE>" &
                                         "<CHILDOF>""" & Ledger & """</CHILDOF>" & '--------------Replace Ledger Name
                                         "<FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH>" &
                                         "</COLLECTION>" &
                                         "</TDLMESSAGE>" &
                                         "</TDL>" &
                                         "</DESC>" &
                                         "</BODY>" &
                                         "</ENVELOPE>"

                    Response = Nothing
                    ' Any exception from building the request or from Response_TallyRequest falls
                    ' to the handler below, which reports a connection error and leaves the
                    ' method.
                    Response = Response_TallyRequest()

                    Try
                        ' This maps the reply back to an accented character that was escaped in
                        ' the ledger name. Every "?" and every U+FFFD character anywhere in the
                        ' response becomes that character, not only those inside the ledger name.
                        ' Only the first matching branch runs, so at most one accented character
                        ' can be restored per ledger.
                        If Ledger.Contains("&#194;") Then
                            ' The "?" pass and the U+FFFD pass are wrapped separately, so a
                            ' failure in one does not stop the other from running.
                            Try
                                Response = Response.Replace("?", "Â")
                            Catch ex As Exception

                            End Try
                            Try
                                Response = Response.Replace("�", "Â")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#264;") Then
                            Try
                                Response = Response.Replace("?", "Ĉ")
                            Catch ex As Exception

                            End Try
                            Try
                                Response = Response.Replace("�", "Ĉ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#202;") Then
                            Try
                                Response = Response.Replace("?", "Ê")
                            Catch ex As Exception

                            End Try
                            Try
                                Response = Response.Replace("�", "Ê")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#284;") Then
                            Try
                                Response = Response.Replace("?", "Ĝ")
                            Catch ex As Exception

                            End Try
                            Try
                                Response = Response.Replace("�", "Ĝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#292;") Then
                            Try
                                Response = Response.Replace("?", "Ĥ")
                            Catch ex As Exception

                            End Try
                            Try
                                Response = Response.Replace("�", "Ĥ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#206;") Then
                            Try
                                Response = Response.Replace("?", "Î")
                            Catch ex As Exception

                            End Try
                            Try
                                Response = Response.Replace("�", "Î")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#308;") Then
                            Try
                                Response = Response.Replace("?", "Ĵ")
                            Catch ex As Exception

                            End Try
                            Try
                                Response = Response.Replace("�", "Ĵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#212;") Then
                            Try
                                Response = Response.Replace("?", "Ô")
                            Catch ex As Exception

                            End Try
                            Try
                                Response = Response.Replace("�", "Ô")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#348;") Then
                            Try
                                Response = Response.Replace("?", "Ŝ")
                            Catch ex As Exception

                            End Try
                            Try
                                Response = Response.Replace("�", "Ŝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#219;") Then
                            Try
                                Response = Response.Replace("?", "Û")
                            Catch ex As Exception

                            End Try
                            Try
                                Response = Response.Replace("�", "Û")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#372;") Then
                            Try
                                Response = Response.Replace("?", "Ŵ")
                            Catch ex As Exception

                            End Try
                            Try
                                Response = Response.Replace("�", "Ŵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#374;") Then
                            Try
                                Response = Response.Replace("?", "Ŷ")
                            Catch ex As Exception

                            End Try
                            Try
                                Response = Response.Replace("�", "Ŷ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#7824;") Then
                            Try
                                Response = Response.Replace("?", "Ẑ")
                            Catch ex As Exception

                            End Try
                            Try
                                Response = Response.Replace("�", "Ẑ")
                            Catch ex As Exception

                            End Try

                        ElseIf Ledger.Contains("&#226;") Then
                            Try
                                Response = Response.Replace("?", "â")
                            Catch ex As Exception

                            End Try
                            Try
                                Response = Response.Replace("�", "â")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#265;") Then
                            Try
                                Response = Response.Replace("?", "ĉ")
                            Catch ex As Exception

                            End Try
                            Try
                                Response = Response.Replace("�", "ĉ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#234;") Then
                            Try
                                Response = Response.Replace("?", "ê")
                            Catch ex As Exception

                            End Try
                            Try
                                Response = Response.Replace("�", "ê")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#285;") Then
                            Try
                                Response = Response.Replace("?", "ĝ")
                            Catch ex As Exception

                            End Try
                            Try
                                Response = Response.Replace("�", "ĝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#293;") Then
                            Try
                                Response = Response.Replace("?", "ĥ")
                            Catch ex As Exception

                            End Try
                            Try
                                Response = Response.Replace("�", "ĥ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#238;") Then
                            Try
                                Response = Response.Replace("?", "î")
                            Catch ex As Exception

                            End Try
                            Try
                                Response = Response.Replace("�", "î")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#309;") Then
                            Try
                                Response = Response.Replace("?", "ĵ")
                            Catch ex As Exception

                            End Try
                            Try
                                Response = Response.Replace("�", "ĵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#244;") Then
                            Try
                                Response = Response.Replace("?", "ô")
                            Catch ex As Exception

                            End Try
                            Try
                                Response = Response.Replace("�", "ô")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#349;") Then
                            Try
                                Response = Response.Replace("?", "ŝ")
                            Catch ex As Exception

                            End Try
                            Try
                                Response = Response.Replace("�", "ŝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#251;") Then
                            Try
                                Response = Response.Replace("?", "û")
                            Catch ex As Exception

                            End Try
                            Try
                                Response = Response.Replace("�", "û")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#373;") Then
                            Try
                                Response = Response.Replace("?", "ŵ")
                            Catch ex As Exception

                            End Try
                            Try
                                Response = Response.Replace("�", "ŵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#375;") Then
                            Try
                                Response = Response.Replace("?", "ŷ")
                            Catch ex As Exception

                            End Try
                            Try
                                Response = Response.Replace("�", "ŷ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#7825;") Then
                            Try
                                Response = Response.Replace("?", "ẑ")
                            Catch ex As Exception

                            End Try
                            Try
                                Response = Response.Replace("�", "ẑ")
                            Catch ex As Exception

                            End Try
                        Else
                            ' When the name holds no escaped accent, every "?" in the whole reply
                            ' is removed and any U+FFFD characters are left as they are, so a
                            ' narration such as "Paid?" comes back as "Paid".
                            Response = Response.Replace("?", "") '---Replace ? Symbol
                        End If
                    Catch ex As Exception

                    End Try
                    ' Failures in the reply fix-ups above and in HttpReplace are swallowed here.
                    ' Only a failure while building the request or calling Response_TallyRequest
                    ' reaches the connection-error handler.
                    Try
                        HttpReplace() '----------------REPLACE HTTP,Colon & Space
                    Catch ex As Exception

                    End Try
                Catch ex As Exception
                    ' Leaves the whole method, not just this ledger. No later ledger is requested,
                    ' no worksheet is written, and only ScreenUpdating is restored on this path.
                    EndProgressBar()
                    MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try
                ' HttpReplace also runs here, outside the request Try, so on the normal path it is
                ' called twice for each ledger; a failure of this call is ignored as well.
                Try
                    HttpReplace() '----------------REPLACE HTTP,Colon & Space
                Catch ex As Exception

                End Try
                ' The progress bar started before the loop is ended here for every ledger, and
                ' processThread then shows a message for this ledger's extraction.
                EndProgressBar()


                ' Ledger still holds the escaped name here, so a name with "&" is shown as
                ' "&amp;".
                processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")

                ' Comparing a String to Nothing with = is also True for "", so an empty reply skips
                ' this ledger and the loop moves on to the next one.
                If Response = Nothing Then
                    ' The progress bar is closed again before skipping, and the loop goes on to
                    ' request the remaining ledgers.
                    EndProgressBar()

                    Continue For
                End If

                Try
                    Dim sInput As String = Response
                    ' Encoded carriage returns, line feeds and &quot; are deleted rather than
                    ' decoded. Multi-line text and quoted text in the reply therefore arrive
                    ' joined and without quotes.
                    Dim r As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    Dim rResult As String = r.Replace(sInput, "")
                    Response = rResult

                Catch exp As Exception

                End Try
                Try
                    ' Chr(5) is a control character that XML 1.0 does not allow, so
                    ' XmlDocument.Load would reject a reply containing it; each one becomes a
                    ' space before parsing.
                    Response = Response.Replace(Chr(5), " ")
                Catch ex As Exception

                End Try

                Try
                    Dim doc_Db As New XmlDocument
                    ' When the reply does not parse, it is passed to GetNewXMLFile and the
                    ' document is loaded from test_Db.XML under pfFolderPath instead. The same
                    ' path is deleted near the end, so both places must change together. If this
                    ' second load also fails, the catch that closes the ledger body names this
                    ' ledger in a message and moves on.
                    Try
                        doc_Db.Load(New IO.StringReader(Response))
                    Catch ex As Exception
                        GetNewXMLFile(Response)
                        doc_Db.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                    End Try

                    ' Only VOUCHER elements at this exact absolute path are read. A reply with
                    ' another shape, or with no vouchers in the period, yields no nodes and adds
                    ' no rows for this ledger, with no message.
                    Dim xmlNodes_Db As XmlNodeList = doc_Db.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")


                    For Each xmlNode_Db As XmlNode In xmlNodes_Db
                        Dim Date_Data_Db As String = ""
                        Dim VchType_Data_Db As String = ""
                        Dim VchNo_Data_Db As String = ""
                        Dim Date_Data_Db_New As String = Nothing


                        ' DATE, VOUCHERTYPENAME and VOUCHERNUMBER are read in that order inside
                        ' one Try. If one is missing, SelectSingleNode returns Nothing and
                        ' InnerText throws, so the fields read before it keep their values and the
                        ' rest stay "". A voucher without VOUCHERTYPENAME therefore ends up with
                        ' an empty type and an empty number.
                        Try
                            Date_Data_Db = xmlNode_Db.SelectSingleNode("DATE").InnerText

                            VchType_Data_Db = xmlNode_Db.SelectSingleNode("VOUCHERTYPENAME").InnerText

                            VchNo_Data_Db = xmlNode_Db.SelectSingleNode("VOUCHERNUMBER").InnerText

                        Catch ex As Exception

                        End Try

                        Try
                            ' DATE is read as yyyyMMdd: the first four characters give the year,
                            ' the next two the month and the last two the day. An empty DATE skips
                            ' this block and leaves Date_Data_Db_New as Nothing, so the row's
                            ' first cell stays blank.
                            If (Date_Data_Db IsNot Nothing) AndAlso Date_Data_Db <> "" Then

                                ' The CDate result is overwritten by the next line, so this line
                                ' only tests whether the day/month/year text converts under the
                                ' current culture. Whether it converts or throws, the stored value
                                ' is the same "dd MonthName yyyy" text, with the month name from
                                ' getMonthName.
                                Date_Data_Db_New = CDate(CDate(Date_Data_Db.Substring(6, 2) & "/" & Date_Data_Db.Substring(4, 2) & "/" & Date_Data_Db.Substring(0, 4)))
                                Date_Data_Db_New = Date_Data_Db.Substring(6, 2) & " " & getMonthName(Date_Data_Db.Substring(4, 2)) & " " & Date_Data_Db.Substring(0, 4)

                            End If
                        Catch ex As Exception

                            ' Builds the same text as the Try branch. If DATE is shorter than
                            ' eight characters, Substring throws again inside this Catch. That
                            ' exception reaches the catch that closes the ledger body, which names
                            ' the ledger in a message and skips its remaining vouchers.
                            Date_Data_Db_New = Date_Data_Db.Substring(6, 2) & " " & getMonthName(Date_Data_Db.Substring(4, 2)) & " " & Date_Data_Db.Substring(0, 4)
                        End Try
                        ' Setting ColumnCount to 6 before each Rows.Add makes sure cells 0 to 5
                        ' exist on the unbound grid. In order, the columns hold the date, the
                        ' entry's ledger name, the voucher type, the voucher number, amounts that
                        ' carried a minus sign, and all other amounts.
                        Try
                            DGV_DisplayExt.Refresh()
                            DGV_DisplayExt.ColumnCount = 6
                        Catch ex As Exception

                        End Try

                        ' The voucher's first row gets its date, type and number now. Its ledger
                        ' and amount cells are filled by whichever entry comes first in the three
                        ' lists below.
                        DGV_DisplayExt.Rows.Add()
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = Date_Data_Db_New
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VchType_Data_Db
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VchNo_Data_Db


                        ' A counts entries across all three lists of this voucher and is not reset
                        ' between them, so only the voucher's very first entry writes into the row
                        ' just added. Every later entry, from any list, adds its own row. A
                        ' voucher with three entries gives three rows, and one with no entries
                        ' keeps a single row with empty ledger and amount cells.
                        Dim xmlNodes_Db1 As XmlNodeList = xmlNode_Db.SelectNodes("LEDGERENTRIES.LIST")
                        Dim A As Integer = 0
                        For Each xmlNode1_Db As XmlNode In xmlNodes_Db1
                            If A = 0 Then
                                Dim Ledger_Data_Db As String = ""
                                Dim Amount_Data_Db As String = ""

                                Try
                                    Ledger_Data_Db = xmlNode1_Db.SelectSingleNode("LEDGERNAME").InnerText

                                    Amount_Data_Db = xmlNode1_Db.SelectSingleNode("AMOUNT").InnerText

                                Catch ex As Exception

                                End Try


                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = Ledger_Data_Db

                                ' An amount with a minus sign goes to column 4 with the sign
                                ' dropped, and any other amount goes to column 5. So "-2500.00"
                                ' lands in column 4 as "2500.00", and "2500.00" lands in column 5
                                ' unchanged. A missing LEDGERNAME or AMOUNT leaves "" here, which
                                ' has neither "-" nor "=" and so writes an empty column 5.
                                If Amount_Data_Db.Contains("-") Then
                                    ' When the amount holds "=", only the text between the first
                                    ' and second "=" is kept, and the currency marker with its
                                    ' minus or space is stripped from it. Any other leftover
                                    ' characters are removed later by the digit-only pass after
                                    ' the loop.
                                    If Amount_Data_Db.Contains("=") Then
                                        Dim split() As String = Amount_Data_Db.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = split(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount_Data_Db.Replace("-", "")
                                    End If
                                Else
                                    If Amount_Data_Db.Contains("=") Then
                                        Dim split() As String = Amount_Data_Db.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = split(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount_Data_Db
                                    End If
                                End If
                            Else
                                ' Every entry after the first adds a fresh row that repeats the
                                ' voucher's date, type and number, so each sheet row carries its
                                ' own voucher details.
                                Try
                                    DGV_DisplayExt.Refresh()
                                    DGV_DisplayExt.ColumnCount = 6
                                Catch ex As Exception

                                End Try
                                DGV_DisplayExt.Rows.Add()
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = Date_Data_Db_New
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VchType_Data_Db
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VchNo_Data_Db
                                Dim Ledger_Data_Db As String = ""
                                Dim Amount_Data_Db As String = ""

                                Try
                                    Ledger_Data_Db = xmlNode1_Db.SelectSingleNode("LEDGERNAME").InnerText

                                    Amount_Data_Db = xmlNode1_Db.SelectSingleNode("AMOUNT").InnerText

                                Catch ex As Exception

                                End Try


                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = Ledger_Data_Db

                                If Amount_Data_Db.Contains("-") Then
                                    If Amount_Data_Db.Contains("=") Then
                                        Dim split() As String = Amount_Data_Db.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = split(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount_Data_Db.Replace("-", "")
                                    End If
                                Else
                                    If Amount_Data_Db.Contains("=") Then
                                        Dim split() As String = Amount_Data_Db.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = split(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount_Data_Db
                                    End If
                                End If
                            End If

                            A = A + 1
                        Next


                        Try
                            ' ALLLEDGERENTRIES.LIST entries are handled exactly like the ones
                            ' above and keep counting in A. A failure stops only the rest of this
                            ' list, and the inventory list below is still read.
                            Dim xmlNodes_DbAll As XmlNodeList = xmlNode_Db.SelectNodes("ALLLEDGERENTRIES.LIST")
                            For Each xmlNodeAll_Db As XmlNode In xmlNodes_DbAll
                                If A = 0 Then
                                    Dim Ledger_Data_Db As String = ""
                                    Dim Amount_Data_Db As String = ""

                                    Try
                                        Ledger_Data_Db = xmlNodeAll_Db.SelectSingleNode("LEDGERNAME").InnerText

                                        Amount_Data_Db = xmlNodeAll_Db.SelectSingleNode("AMOUNT").InnerText

                                    Catch ex As Exception

                                    End Try


                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = Ledger_Data_Db

                                    If Amount_Data_Db.Contains("-") Then
                                        If Amount_Data_Db.Contains("=") Then
                                            Dim split() As String = Amount_Data_Db.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = split(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount_Data_Db.Replace("-", "")
                                        End If
                                    Else
                                        If Amount_Data_Db.Contains("=") Then
                                            Dim split() As String = Amount_Data_Db.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = split(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount_Data_Db
                                        End If
                                    End If
                                Else
                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 6
                                    Catch ex As Exception

                                    End Try
                                    DGV_DisplayExt.Rows.Add()
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = Date_Data_Db_New
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VchType_Data_Db
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VchNo_Data_Db
                                    Dim Ledger_Data_Db As String = ""
                                    Dim Amount_Data_Db As String = ""

                                    Try
                                        Ledger_Data_Db = xmlNodeAll_Db.SelectSingleNode("LEDGERNAME").InnerText

                                        Amount_Data_Db = xmlNodeAll_Db.SelectSingleNode("AMOUNT").InnerText

                                    Catch ex As Exception

                                    End Try


                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = Ledger_Data_Db

                                    If Amount_Data_Db.Contains("-") Then
                                        If Amount_Data_Db.Contains("=") Then
                                            Dim split() As String = Amount_Data_Db.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = split(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount_Data_Db.Replace("-", "")
                                        End If
                                    Else
                                        If Amount_Data_Db.Contains("=") Then
                                            Dim split() As String = Amount_Data_Db.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = split(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount_Data_Db
                                        End If
                                    End If
                                End If

                                A = A + 1
                            Next
                        Catch ex As Exception

                        End Try
                        Try
                            ' Ledger lines nested under each inventory entry's
                            ' ACCOUNTINGALLOCATIONS.LIST are the third source, again counted in A.
                            ' A voucher whose only ledger lines sit here still fills its first row
                            ' from them.
                            Dim xmlNodes_DbB As XmlNodeList = xmlNode_Db.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST") 'GET inventory ledgers
                            For Each xmlNodeB_Db As XmlNode In xmlNodes_DbB
                                If A = 0 Then
                                    Dim Ledger_Data_Db As String = ""
                                    Dim Amount_Data_Db As String = ""

                                    Try
                                        Ledger_Data_Db = xmlNodeB_Db.SelectSingleNode("LEDGERNAME").InnerText

                                        Amount_Data_Db = xmlNodeB_Db.SelectSingleNode("AMOUNT").InnerText

                                    Catch ex As Exception

                                    End Try


                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = Ledger_Data_Db

                                    If Amount_Data_Db.Contains("-") Then
                                        If Amount_Data_Db.Contains("=") Then
                                            Dim split() As String = Amount_Data_Db.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = split(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount_Data_Db.Replace("-", "")
                                        End If
                                    Else
                                        If Amount_Data_Db.Contains("=") Then
                                            Dim split() As String = Amount_Data_Db.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = split(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount_Data_Db
                                        End If
                                    End If
                                Else
                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 6
                                    Catch ex As Exception

                                    End Try
                                    DGV_DisplayExt.Rows.Add()
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = Date_Data_Db_New
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VchType_Data_Db
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VchNo_Data_Db
                                    Dim Ledger_Data_Db As String = ""
                                    Dim Amount_Data_Db As String = ""

                                    Try
                                        Ledger_Data_Db = xmlNodeB_Db.SelectSingleNode("LEDGERNAME").InnerText

                                        Amount_Data_Db = xmlNodeB_Db.SelectSingleNode("AMOUNT").InnerText

                                    Catch ex As Exception

                                    End Try


                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = Ledger_Data_Db

                                    If Amount_Data_Db.Contains("-") Then
                                        If Amount_Data_Db.Contains("=") Then
                                            Dim split() As String = Amount_Data_Db.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = split(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount_Data_Db.Replace("-", "")
                                        End If
                                    Else
                                        If Amount_Data_Db.Contains("=") Then
                                            Dim split() As String = Amount_Data_Db.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = split(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount_Data_Db
                                        End If
                                    End If
                                End If

                                A = A + 1
                            Next
                        Catch ex As Exception

                        End Try
                    Next
                Catch ex As Exception
                    ' The unescaped name from Ledgers is shown, and the loop moves on to the next
                    ' ledger. Rows already added for this ledger's earlier vouchers stay in the
                    ' grid.
                    MessageBox.Show("Error in reading " & Ledgers.ToString & " transactions: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Try
            Next
            ' Runs once, after every ledger is in the grid. Column 4 first loses any "-", then
            ' both amount columns keep only digits and "." characters, so "1,25,000.00 Dr" becomes
            ' "125000.00". Every point is kept, even several. Empty cells stay empty, and cells
            ' with no value are skipped.
            Try
                For i As Integer = 0 To DGV_DisplayExt.Rows.Count - 1
                    If DGV_DisplayExt.Rows(i).Cells(4).Value IsNot Nothing Then
                        DGV_DisplayExt.Rows(i).Cells(4).Value = DGV_DisplayExt.Rows(i).Cells(4).Value.ToString().Replace("-", "")
                        Dim str As String = DGV_DisplayExt.Rows(i).Cells(4).Value
                        If (str <> Nothing) Then
                            ' The loop works even though str is reassigned inside it, because For
                            ' Each walks the original string. Each Replace removes every copy of
                            ' that character at once, so later copies are already gone from str
                            ' when the loop reaches them.
                            For Each c As Char In str
                                Select Case c
                                    Case "."c
                                    Case "0"c To "9"c
                                    Case Else
                                        str = str.Replace(c, String.Empty)
                                End Select
                            Next
                        End If

                        DGV_DisplayExt.Rows(i).Cells(4).Value = str
                    End If
                    ' Column 5 gets no separate minus step, but "-" is neither a digit nor a
                    ' point, so the filter below drops it anyway.
                    If DGV_DisplayExt.Rows(i).Cells(5).Value IsNot Nothing Then
                        Dim str As String = DGV_DisplayExt.Rows(i).Cells(5).Value
                        If (str <> Nothing) Then
                            For Each c As Char In str
                                Select Case c
                                    Case "."c
                                    Case "0"c To "9"c
                                    Case Else
                                        str = str.Replace(c, String.Empty)
                                End Select
                            Next
                        End If

                        DGV_DisplayExt.Rows(i).Cells(5).Value = str
                    End If
                Next i
            Catch ex As Exception

            End Try

            ' This right alignment affects only the grid on the form; the worksheet's alignment is
            ' set separately below.
            DGV_DisplayExt.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_DisplayExt.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            ' GFName is set to the report title before the sheet steps, and it stays set even when
            ' no records are found.
            GFName = "LongPendingSalaryPayable"
            ' An empty grid still gets a sheet, holding only "No Records Found", for instance when
            ' no ledger returned any voucher. This branch returns early, skipping the header,
            ' paste and formatting steps and the deletion of test_Db.XML.
            If DGV_DisplayExt.RowCount = 0 Then
                EndProgressBar()
                Try
                    ' Worksheets.Add takes Before, After, Count and Type. Passing the active sheet
                    ' as After places the new sheet right behind it, and Excel makes the new sheet
                    ' active, which is why the lines below work through ActiveSheet.
                    Dim excelSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(Missing.Value, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name), Missing.Value, Missing.Value)

                    Dim ReportTitle As String = "LongPendingSalaryPayable"

                    Try
                        ' The name comes from ListOfSheetNames for the report title; if that call
                        ' or the rename fails, the sheet keeps the name Excel gave it.
                        SheetFileName = ListOfSheetNames(ReportTitle)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
                    Catch ex As Exception

                    End Try
                    ' A1:XFD1048576 covers every cell of a modern worksheet, so the clear and the
                    ' bold below apply to the whole sheet, not just A1.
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

            ' Same placement as in the empty case: the new sheet goes right after the active one
            ' and becomes active. SheetAdded is set only after Add returns, so a failure in Add
            ' ends the method in the outer catch.
            Dim excelSheet1 As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(Missing.Value, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name), Missing.Value, Missing.Value)
            SheetAdded = True

            Dim ReportTitle1 As String = "LongPendingSalaryPayable"

            Try
                SheetFileName = ListOfSheetNames(ReportTitle1)
                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
            Catch ex As Exception

            End Try

            Try
                Delimiters()
            Catch ex As Exception

            End Try

            ' Row 1 receives the grid's header text for each of its columns, in grid order.
            For k As Integer = 0 To DGV_DisplayExt.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, k + 1) = DGV_DisplayExt.Columns(k).HeaderText.ToString
            Next k
            Dim xlSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = Missing.Value
            Dim mySheet As Object
            mySheet = xlSheet
            mySheet.Range("A1", misValue).EntireRow.Font.Bold = True
            ' The grid data travels to Excel through the Windows clipboard. With header text
            ' excluded and all cells selected, GetClipboardContent yields tab-separated Unicode
            ' text with one line per row. That text replaces whatever was on the clipboard and is
            ' pasted so each tab starts a new cell.
            DGV_DisplayExt.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            DGV_DisplayExt.SelectAll()
            Dim sa As String = TryCast(DGV_DisplayExt.GetClipboardContent().GetData(System.Windows.Forms.DataFormats.UnicodeText), String)
            System.Windows.Forms.Clipboard.SetText(sa, TextDataFormat.UnicodeText)

            ' Pasting starts at A3, so row 2 stays empty between the header row and the data.
            Globals.ThisAddIn.Application.ActiveSheet.Range("A3").Select()
            Globals.ThisAddIn.Application.ActiveSheet.Paste()
            mySheet = Nothing
            releaseObject1(xlSheet)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
            ' Selecting row 2 before setting FreezePanes freezes the rows above it, which keeps
            ' row 1 in view while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            ' Each used column is autofitted, then capped at a width of 80, with wrapping turned
            ' on for any column that hit the cap. A column autofitted to 120 ends at 80 and wraps
            ' its text.
            For C As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, C + 1).entirecolumn.select
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, C + 1).entirecolumn.WrapText = True
                End If

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, C + 1).select
            Next


            Try
                ' These lines run after the header row was centered and column A was set to left.
                ' As a result, columns A, D, E and F, header cells included, end up right-aligned.
                ' Application.Cells refers to the active sheet, which is the new report sheet.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 1).select
            Catch ex As Exception

            End Try

            Try
                ' Columns E and F hold the two amount columns and get Excel's built-in "Comma"
                ' style, which shows thousand separators and two decimals.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            EndProgressBar()
            Try
                ' The fallback file for unparsable replies is removed only on this full path. The
                ' no-records exit and the error exits leave any copy on disk.
                If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If

            Catch ex As Exception

            End Try

            FreezeHeaderRow()
            Try
                HormoniseColName()
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
        Catch ex As Exception
            ' A failure before the report sheet existed, such as one from Worksheets.Add, ends the
            ' method here once screen updating and alerts are back on.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            If Not SheetAdded Then Exit Sub
        End Try


        ' EmpRow and the AutoFilter run after both the normal path and a failure caught once the
        ' report sheet was added, but not after the earlier Exit Sub exits.
        Try
            EmpRow()
        Catch ex As Exception

        End Try
        Try
            Globals.ThisAddIn.Application.Range("A1").Select()
            ' Called on the single cell A1, AutoFilter works on the block of filled cells around
            ' it; on this newly added sheet that turns filtering on.
            Globals.ThisAddIn.Application.Selection.AutoFilter
        Catch ex As Exception

        End Try
    End Sub
End Class
