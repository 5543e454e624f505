' Builds a listing of cash vouchers for the ledgers checked in Chk_ListOfLedgers and writes it to
' a new Excel worksheet. For each ledger, the name is escaped into an XML export request, and the
' reply from Response_TallyRequest is cleaned and parsed. Each voucher then becomes at least one
' row in DGV_CashDetails, kept only when one of its entry ledger names contains "cash" in any
' letter case. After all ledgers are read, the two amount columns are reduced to digits and dots,
' and the grid is copied through the clipboard onto a sheet named from ListOfSheetNames(GFName).
' The stages must run in this order, because each later stage reads the grid or the active sheet
' the stage before it left behind.
Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools.Excel
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Math
Imports System.Windows.Forms

Imports System.Web

Imports System.IO
Imports System.Text.Encoding
Imports System.Text.RegularExpressions
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Management


Partial Public Class Frm_Audit_CashBankTrans
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes no arguments. It reads form controls (Chk_ListOfLedgers, Rb_TallyGateway, Rb_Custom)
    ''' and class fields (gReMinVal, gReMaxVal, GFName, pfFolderPath), and it writes to
    ''' DGV_CashDetails, to the fields Ledger, RequestXML and SheetFileName, and to a newly added
    ''' worksheet. An active workbook is required, because both output paths add a sheet after the
    ''' active sheet.
    ''' </summary>
    Private Sub ListOfLedgersDetails4VouchersOnlyCash()
        ' Both settings stay off while the grid and the sheet are built. This method turns them
        ' back on only in its catch paths: the connection failure restores ScreenUpdating alone,
        ' and the outer catch restores both.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            ' Any error from SelectAll is ignored, so extraction still runs. The loop below reads
            ' only CheckedItems, so whatever is checked when it starts decides which ledgers are
            ' requested.
            SelectAll(Chk_ListOfLedgers)
        Catch ex As Exception

        End Try
        ' The data source is cleared before Rows.Clear because a DataGridView bound to a data
        ' source will not clear its rows directly. Together the two lines make the grid start
        ' empty, which the RowCount = 0 check after the loop relies on.
        DGV_CashDetails.DataSource = Nothing
        DGV_CashDetails.Rows.Clear()
        '======================================
        Try
            StartProgressBar1()
            Dim Reply As String = Nothing
            ' Unread collects the readable names of ledgers whose reply could not be turned into
            ' rows, each on its own line. They are reported in a single message once every ledger
            ' has been tried.
            Dim Unread As String = ""
            ' RequestXML is a class field, not a local. It is reset once here and then overwritten
            ' for each ledger, but only when one of the two radio buttons is checked.
            RequestXML = Nothing
            ' Each checked ledger goes through the same steps: escape the name, request, clean the
            ' reply, parse, add rows. A parsing failure only marks that ledger in Unread. A
            ' failure in the request step ends the whole method.
            For Each Selecteditem In Chk_ListOfLedgers.CheckedItems
                ' Ledger is a field shared with the rest of the class. From here on it holds the
                ' escaped name that goes into the request, and it is never changed back to the
                ' readable name.
                Ledger = Selecteditem.ToString
                '==================== to handle ampersand, quotes symbols, starts

                If Ledger.Contains("&") Then
                    ' Ampersands must be escaped before anything else. Every later replacement
                    ' inserts text that begins with &, and escaping & afterwards would turn &lt;
                    ' into &amp;lt; and &#194; into &amp;#194;.
                    Try
                        Ledger = Ledger.Replace("&", "&amp;")
                    Catch ex As Exception

                    End Try
                End If
                ' Angle brackets are escaped for every name, so a name such as A<B becomes A&lt;B
                ' and cannot open or close an element inside CHILDOF.
                Ledger = Ledger.Replace("<", "&lt;").Replace(">", "&gt;")
                If Ledger.Contains(Chr(34)) Then
                    Try
                        ' Double quotes are dropped rather than escaped, because the name is
                        ' placed between literal quote characters inside CHILDOF. A name such as
                        ' 12" Pipes is sent as 12 Pipes.
                        Ledger = Ledger.Replace(Chr(34), "")
                    Catch ex As Exception
                    End Try
                End If
                ' From here on, each listed accented letter is replaced by its decimal numeric
                ' character reference, for example Â becomes &#194;. Each check is separate, so a
                ' name containing several different listed letters has every one of them replaced.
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
                    'Ê is coded as &#202 - Regress Aug'22
                End If
                If Ledger.Contains("Ê") Then
                    Try
                        Ledger = Ledger.Replace("Ê", "&#202;")
                    Catch ex As Exception
                    End Try
                    'Ĝ is coded as &#284 - Regress Aug'22
                End If
                If Ledger.Contains("Ĝ") Then
                    Try
                        Ledger = Ledger.Replace("Ĝ", "&#284;")
                    Catch ex As Exception
                    End Try
                    'Ĥ is coded as &#292 - Regress Aug'22
                End If
                If Ledger.Contains("Ĥ") Then
                    Try
                        Ledger = Ledger.Replace("Ĥ", "&#292;")
                    Catch ex As Exception
                    End Try
                    'Î is coded as &#206 - Regress Aug'22
                End If
                If Ledger.Contains("Î") Then
                    Try
                        Ledger = Ledger.Replace("Î", "&#206;")
                    Catch ex As Exception
                    End Try
                    'Ĵ is coded as &#308 - Regress Aug'22
                End If
                If Ledger.Contains("Ĵ") Then
                    Try
                        Ledger = Ledger.Replace("Ĵ", "&#308;")
                    Catch ex As Exception
                    End Try
                    'Ô is coded as &#212 - Regress Aug'22
                End If
                If Ledger.Contains("Ô") Then
                    Try
                        Ledger = Ledger.Replace("Ô", "&#212;")
                    Catch ex As Exception
                    End Try
                    'Ŝ is coded as &#348 - Regress Aug'22
                End If
                If Ledger.Contains("Ŝ") Then
                    Try
                        Ledger = Ledger.Replace("Ŝ", "&#348;")
                    Catch ex As Exception
                    End Try
                    'Û is coded as &#219 - Regress Aug'22
                End If
                If Ledger.Contains("Û") Then
                    Try
                        Ledger = Ledger.Replace("Û", "&#219;")
                    Catch ex As Exception
                    End Try
                    'Ŵ is coded as &#372
                End If
                If Ledger.Contains("Ŵ") Then
                    Try
                        Ledger = Ledger.Replace("Ŵ", "&#372;")
                    Catch ex As Exception
                    End Try
                    'Ŷ is coded as &#374
                End If
                If Ledger.Contains("Ŷ") Then
                    Try
                        Ledger = Ledger.Replace("Ŷ", "&#374;")
                    Catch ex As Exception
                    End Try
                    'Ẑ is coded as &#7824;
                End If
                If Ledger.Contains("Ẑ") Then
                    Try
                        Ledger = Ledger.Replace("Ẑ", "&#7824;")
                    Catch ex As Exception
                    End Try
                End If
                ' The lower-case letters follow the same pattern. The comparison is
                ' case-sensitive, so Â and â are checked and replaced separately.
                If Ledger.Contains("â") Then
                    Try
                        Ledger = Ledger.Replace("â", "&#226;")
                    Catch ex As Exception
                    End Try
                    'ĉ is coded as &#265
                End If
                If Ledger.Contains("ĉ") Then
                    Try
                        Ledger = Ledger.Replace("ĉ", "&#265;")
                    Catch ex As Exception
                    End Try
                    'ê is coded as &#234
                End If
                If Ledger.Contains("ê") Then
                    Try
                        Ledger = Ledger.Replace("ê", "&#234;")
                    Catch ex As Exception
                    End Try
                    'ĝ is coded as &#285
                End If
                If Ledger.Contains("ĝ") Then
                    Try
                        Ledger = Ledger.Replace("ĝ", "&#285;")
                    Catch ex As Exception
                    End Try
                    'ĥ is coded as &#293
                End If
                If Ledger.Contains("ĥ") Then
                    Try
                        Ledger = Ledger.Replace("ĥ", "&#293;")
                    Catch ex As Exception
                    End Try
                    'î is coded as &#238
                End If
                If Ledger.Contains("î") Then
                    Try
                        Ledger = Ledger.Replace("î", "&#238;")
                    Catch ex As Exception
                    End Try
                    'ĵ is coded as &#309
                End If
                If Ledger.Contains("ĵ") Then
                    Try
                        Ledger = Ledger.Replace("ĵ", "&#309;")
                    Catch ex As Exception
                    End Try
                    'ô coded as &#244
                End If
                If Ledger.Contains("ô") Then
                    Try
                        Ledger = Ledger.Replace("ô", "&#244;")
                    Catch ex As Exception
                    End Try
                    'ŝ is coded as &#349
                End If
                If Ledger.Contains("ŝ") Then
                    Try
                        Ledger = Ledger.Replace("ŝ", "&#349;")
                    Catch ex As Exception
                    End Try
                    'û coded as &#251
                End If
                If Ledger.Contains("û") Then
                    Try
                        Ledger = Ledger.Replace("û", "&#251;")
                    Catch ex As Exception
                    End Try
                    'ŵ coded as &#373
                End If
                If Ledger.Contains("ŵ") Then
                    Try
                        Ledger = Ledger.Replace("ŵ", "&#373;")
                    Catch ex As Exception
                    End Try
                    'ŷ is coded as &#375;
                End If
                If Ledger.Contains("ŷ") Then
                    Try
                        Ledger = Ledger.Replace("ŷ", "&#375;")
                    Catch ex As Exception
                    End Try
                    'ẑ is coded as &#7825
                End If
                If Ledger.Contains("ẑ") Then
                    Try
                        Ledger = Ledger.Replace("ẑ", "&#7825;")
                    Catch ex As Exception
                    End Try

                Else
                    Ledger = Ledger
                End If
                '==================== to handle ampersand, quotes symbols, ENDS

                Try
                    ' If neither radio button is checked, RequestXML keeps its previous value:
                    ' Nothing for the first ledger, or the request of the previous ledger after
                    ' that.
                    If Rb_TallyGateway.Checked = True Then
                        ' Asks for the voucher collection whose CHILDOF is the quoted, escaped
                        ' ledger name. The range runs from 01/04 of gReMinVal to 31/03 of
                        ' gReMaxVal. FETCH lists the voucher fields that the parsing below reads:
                        ' DATE, the entry lists, VOUCHERTYPENAME and VOUCHERNUMBER among them.
                        RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>Vouchers of Party</ID></HEADER><BODY><DESC><STATICVARIABLES><EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Chr(34) & "01/04/" & gReMinVal & Chr(34) & "</SVFROMDATE><SVTODATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Chr(34) & "31/03/" & gReMaxVal & Chr(34) & "</SVTODATE></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=" & Chr(34) & "Vouchers of Party" & Chr(34) & " ISMODIFY=" & Chr(34) & "No" & Chr(34) & "><TYPE>VOUCHERS:LEDGER</TYPE><CHILDOF>" & Chr(34) & Ledger & Chr(34) & "</CHILDOF><FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                    ElseIf Rb_Custom.Checked = True Then
                        RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>Vouchers of Party</ID></HEADER><BODY><DESC><STATICVARIABLES><EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Chr(34) & "01/04/" & gReMinVal & Chr(34) & "</SVFROMDATE><SVTODATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Chr(34) & "31/03/" & gReMaxVal & Chr(34) & "</SVTODATE></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=" & Chr(34) & "Vouchers of Party" & Chr(34) & " ISMODIFY=" & Chr(34) & "No" & Chr(34) & "><TYPE>VOUCHERS:LEDGER</TYPE><CHILDOF>" & Chr(34) & Ledger & Chr(34) & "</CHILDOF><FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                    End If
                    Reply = Nothing
                    ' The request text is not passed as an argument; it is left in the RequestXML
                    ' field set just above, before this call.
                    Reply = Response_TallyRequest()
                    '=========================CODING FOR SPECIAL LANGUAGE- NAME OF LEDGER STARTS
                    Try
                        If Ledger.Contains("&#194;") Then
                            Try
                                ' Example: for a name escaped to contain &#194;, a reply name that
                                ' reads ?XYZ becomes ÂXYZ. A name with none of these references
                                ' skips the whole chain, and the reply is kept as received.
                                Reply = Reply.Replace("?", "Â")
                            Catch ex As Exception
                            End Try
                            Try
                                Reply = Reply.Replace("�", "Â")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#264;") Then
                            Try
                                Reply = Reply.Replace("?", "Ĉ")
                            Catch ex As Exception
                            End Try
                            Try
                                Reply = Reply.Replace("�", "Ĉ")
                            Catch ex As Exception
                            End Try
                            'Ê is coded as &#202 - Regress Aug'22
                        ElseIf Ledger.Contains("&#202;") Then
                            Try
                                Reply = Reply.Replace("?", "Ê")
                            Catch ex As Exception
                            End Try
                            Try
                                Reply = Reply.Replace("�", "Ê")
                            Catch ex As Exception
                            End Try
                            'Ĝ is coded as &#284 - Regress Aug'22
                        ElseIf Ledger.Contains("&#284;") Then
                            Try
                                Reply = Reply.Replace("?", "Ĝ")
                            Catch ex As Exception
                            End Try
                            Try
                                Reply = Reply.Replace("�", "Ĝ")
                            Catch ex As Exception
                            End Try
                            'Ĥ is coded as &#292 - Regress Aug'22
                        ElseIf Ledger.Contains("&#292;") Then
                            Try
                                Reply = Reply.Replace("?", "Ĥ")
                            Catch ex As Exception
                            End Try
                            Try
                                Reply = Reply.Replace("�", "Ĥ")
                            Catch ex As Exception
                            End Try
                            'Î is coded as &#206 - Regress Aug'22
                        ElseIf Ledger.Contains("&#206;") Then
                            Try
                                Reply = Reply.Replace("?", "Î")
                            Catch ex As Exception
                            End Try
                            Try
                                Reply = Reply.Replace("�", "Î")
                            Catch ex As Exception
                            End Try
                            'Ĵ is coded as &#308 - Regress Aug'22
                        ElseIf Ledger.Contains("&#308;") Then
                            Try
                                Reply = Reply.Replace("?", "Ĵ")
                            Catch ex As Exception
                            End Try
                            Try
                                Reply = Reply.Replace("�", "Ĵ")
                            Catch ex As Exception
                            End Try
                            'Ô is coded as &#212 - Regress Aug'22
                        ElseIf Ledger.Contains("&#212;") Then
                            Try
                                Reply = Reply.Replace("?", "Ô")
                            Catch ex As Exception
                            End Try
                            Try
                                Reply = Reply.Replace("�", "Ô")
                            Catch ex As Exception
                            End Try
                            'Ŝ is coded as &#348 - Regress Aug'22
                        ElseIf Ledger.Contains("&#348;") Then
                            Try
                                Reply = Reply.Replace("?", "Ŝ")
                            Catch ex As Exception
                            End Try
                            Try
                                Reply = Reply.Replace("�", "Ŝ")
                            Catch ex As Exception
                            End Try
                            'Û is coded as &#219 - Regress Aug'22
                        ElseIf Ledger.Contains("&#219;") Then
                            Try
                                Reply = Reply.Replace("?", "Û")
                            Catch ex As Exception
                            End Try
                            Try
                                Reply = Reply.Replace("�", "Û")
                            Catch ex As Exception
                            End Try
                            'Ŵ is coded as &#372
                        ElseIf Ledger.Contains("&#372;") Then
                            Try
                                Reply = Reply.Replace("?", "Ŵ")
                            Catch ex As Exception
                            End Try
                            Try
                                Reply = Reply.Replace("�", "Ŵ")
                            Catch ex As Exception
                            End Try
                            'Ŷ is coded as &#374
                        ElseIf Ledger.Contains("&#374;") Then
                            Try
                                Reply = Reply.Replace("?", "Ŷ")
                            Catch ex As Exception
                            End Try
                            Try
                                Reply = Reply.Replace("�", "Ŷ")
                            Catch ex As Exception
                            End Try
                            'Ẑ is coded as &#7824
                        ElseIf Ledger.Contains("&#7824;") Then
                            Try
                                Reply = Reply.Replace("?", "Ẑ")
                            Catch ex As Exception
                            End Try
                            Try
                                Reply = Reply.Replace("�", "Ẑ")
                            Catch ex As Exception
                            End Try
                            'â is coded as &#226
                        ElseIf Ledger.Contains("&#226;") Then
                            Try
                                Reply = Reply.Replace("?", "â")
                            Catch ex As Exception
                            End Try
                            Try
                                Reply = Reply.Replace("�", "â")
                            Catch ex As Exception
                            End Try
                            'ĉ is coded as &#265
                        ElseIf Ledger.Contains("&#265;") Then
                            Try
                                Reply = Reply.Replace("?", "ĉ")
                            Catch ex As Exception
                            End Try
                            Try
                                Reply = Reply.Replace("�", "ĉ")
                            Catch ex As Exception
                            End Try
                            'ê is coded as &#234
                        ElseIf Ledger.Contains("&#234;") Then
                            Try
                                Reply = Reply.Replace("?", "ê")
                            Catch ex As Exception
                            End Try
                            Try
                                Reply = Reply.Replace("�", "ê")
                            Catch ex As Exception
                            End Try
                            'ĝ is coded as &#285
                        ElseIf Ledger.Contains("&#285;") Then
                            Try
                                Reply = Reply.Replace("?", "ĝ")
                            Catch ex As Exception
                            End Try
                            Try
                                Reply = Reply.Replace("�", "ĝ")
                            Catch ex As Exception
                            End Try
                            'ĥ is coded as &#293
                        ElseIf Ledger.Contains("&#293;") Then
                            Try
                                Reply = Reply.Replace("?", "ĥ")
                            Catch ex As Exception
                            End Try
                            Try
                                Reply = Reply.Replace("�", "ĥ")
                            Catch ex As Exception
                            End Try
                            'î is coded as &#238
                        ElseIf Ledger.Contains("&#238;") Then
                            Try
                                Reply = Reply.Replace("?", "î")
                            Catch ex As Exception
                            End Try
                            Try
                                Reply = Reply.Replace("�", "î")
                            Catch ex As Exception
                            End Try
                            'ĵ is coded as &#309
                        ElseIf Ledger.Contains("&#309;") Then
                            Try
                                Reply = Reply.Replace("?", "ĵ")
                            Catch ex As Exception
                            End Try
                            Try
                                Reply = Reply.Replace("�", "ĵ")
                            Catch ex As Exception
                            End Try
                            'ô is coded as &#244
                        ElseIf Ledger.Contains("&#244;") Then
                            Try
                                Reply = Reply.Replace("?", "ô")
                            Catch ex As Exception
                            End Try
                            Try
                                Reply = Reply.Replace("�", "ô")
                            Catch ex As Exception
                            End Try
                            'ŝ is coded as &#349
                        ElseIf Ledger.Contains("&#349;") Then

                            Try
                                Reply = Reply.Replace("?", "ŝ")
                            Catch ex As Exception
                            End Try
                            Try
                                Reply = Reply.Replace("�", "ŝ")
                            Catch ex As Exception
                            End Try
                            'û is coded as &#251
                        ElseIf Ledger.Contains("&#251;") Then
                            Try
                                Reply = Reply.Replace("?", "û")
                            Catch ex As Exception
                            End Try
                            Try
                                Reply = Reply.Replace("�", "û")
                            Catch ex As Exception
                            End Try
                            'ŵ is coded as &#373
                        ElseIf Ledger.Contains("&#373;") Then
                            Try
                                Reply = Reply.Replace("?", "ŵ")
                            Catch ex As Exception
                            End Try
                            Try
                                Reply = Reply.Replace("�", "ŵ")
                            Catch ex As Exception
                            End Try
                            'ŷ is coded as &#375
                        ElseIf Ledger.Contains("&#375;") Then
                            Try
                                Reply = Reply.Replace("?", "ŷ")
                            Catch ex As Exception
                            End Try
                            Try
                                Reply = Reply.Replace("�", "ŷ")
                            Catch ex As Exception
                            End Try
                            'ẑ is coded as &#7825
                        ElseIf Ledger.Contains("&#7825;") Then
                            Try
                                Reply = Reply.Replace("?", "ẑ")
                            Catch ex As Exception
                            End Try
                            Try
                                Reply = Reply.Replace("�", "ẑ")
                            Catch ex As Exception
                            End Try
                        End If
                    Catch ex As Exception
                    End Try
                    ' HttpReplace is called here and again right after this Try block, so a
                    ' successful request calls it twice per ledger. Its errors are ignored both
                    ' times.
                    Try
                        HttpReplace()
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    ' A failure while building the request or fetching the reply ends the whole
                    ' run, not just this ledger. Rows already added stay in the grid, nothing is
                    ' written to a sheet, and DisplayAlerts stays off.
                    EndProgressBar()
                    MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
                ' EndProgressBar is called for each ledger before its status text is shown, and
                ' again just below when the reply is empty.
                EndProgressBar()
                ' Ledger holds the escaped form here, so a ledger named A & B is shown as A &amp;
                ' B.
                Call WINCER_PF.processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")
                ' In VB a String compared with "= Nothing" is also true for "", so an empty reply
                ' counts too. That ledger is skipped and the run goes on with the next one.
                If Reply = Nothing Then
                    EndProgressBar()
                    Continue For
                End If
                Try
                    Dim Emptylines As String = Reply
                    ' The pattern removes encoded line breaks (&#13;&#10;, &#10;, &#13;) and
                    ' &quot; entities from the raw reply text before parsing. Narration or address
                    ' text that spans several lines therefore comes out joined, and double quotes
                    ' inside values disappear.
                    Dim Pattern As String = "&#13;&#10;|&#10;|&#13;|&quot;"
                    Dim RegexObj As New Regex(Pattern, RegexOptions.Compiled)
                    Dim SplitLine As String = RegexObj.Replace(Emptylines, "")

                    Reply = SplitLine
                Catch ex As Exception
                End Try
                '{ Replace character 5 (control character) with a space. }  
                Try
                    ' Character 5 is not allowed in XML 1.0 text, so leaving it in would make the
                    ' load below fail. Replacing it with a space keeps the words on either side
                    ' apart.
                    Reply = Reply.Replace(Chr(5), " ")
                Catch ex As Exception

                End Try
                Try
                    Dim doc As New XmlDocument()
                    Try
                        ' If the reply text will not parse, it is given to GetNewXMLFile and the
                        ' file at this path is loaded instead. If that load also fails, the outer
                        ' catch skips every voucher of this ledger, and one message after the loop
                        ' names it.
                        doc.Load(New System.IO.StringReader(Reply))
                    Catch ex As Exception
                        ' GetNewXMLFile is given the cleaned reply, and the fixed file test_Db.XML
                        ' under pfFolderPath is loaded next. That file is deleted only near the
                        ' end of a run that produced rows.
                        Call GetNewXMLFile(Reply)
                        doc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                    End Try
                    ' The XPath is absolute, so only VOUCHER elements under
                    ' ENVELOPE/BODY/DATA/COLLECTION become rows. A reply with a different shape
                    ' gives an empty list and adds nothing for this ledger, and the ledger is not
                    ' recorded in Unread.
                    Dim transactions As XmlNodeList = doc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")
                    ' Each voucher appends its rows at the end of the grid, and the row being
                    ' filled is always DGV_CashDetails.RowCount - 1. Nothing else may add or
                    ' remove grid rows while a voucher is being read.
                    For Each transaction As XmlNode In transactions
                        ' RowCount counts only the rows added for this voucher; the cash filter
                        ' uses it to remove them again. numList gathers this voucher's lower-cased
                        ' entry names for that same filter.
                        Dim RowCount As Integer = 0
                        Dim numList As New ArrayList()
                        Dim logdate As String = ""
                        Dim VCHtype As String = ""
                        Dim VCHNumber As String = ""
                        ' DT stays Nothing when the voucher has no readable DATE, which leaves the
                        ' date cells of its rows empty.
                        Dim DT As String = Nothing
                        Try
                            ' All three fields are read in one Try. If DATE is missing, the other
                            ' two are never read and all three stay empty. If only VOUCHERNUMBER
                            ' is missing, the date and type are kept.
                            logdate = transaction.SelectSingleNode("DATE").InnerText
                            VCHtype = transaction.SelectSingleNode("VOUCHERTYPENAME").InnerText
                            VCHNumber = transaction.SelectSingleNode("VOUCHERNUMBER").InnerText
                        Catch ex As Exception
                        End Try
                        Try
                            If logdate IsNot Nothing AndAlso logdate <> "" Then
                                ' DATE is read as yyyyMMdd: characters 7-8 are the day, 5-6 the
                                ' month and 1-4 the year. The CDate line only tests whether those
                                ' parts form a valid date; its result is overwritten on the next
                                ' line. The catch builds the same day, getMonthName(month), year
                                ' text, so DT comes out the same either way. A DATE shorter than
                                ' eight characters makes the catch throw as well, which abandons
                                ' the rest of this ledger and lists it in Unread.
                                DT = CStr(CDate(logdate.Substring(6, 2) & "/" & logdate.Substring(4, 2) & "/" & logdate.Substring(0, 4)))
                                DT = CStr(logdate.Substring(6, 2) & " " & getMonthName(logdate.Substring(4, 2)) & " " & logdate.Substring(0, 4))
                            End If
                        Catch ex As Exception
                            DT = CStr(logdate.Substring(6, 2) & " " & getMonthName(logdate.Substring(4, 2)) & " " & logdate.Substring(0, 4))
                        End Try
                        Try
                            DGV_CashDetails.Refresh()
                            ' ColumnCount is set to 6 before every added row. It only changes the
                            ' grid the first time, and it ensures Cells(0) through Cells(5) exist.
                            ' The columns are: 0 date, 1 entry ledger name, 2 voucher type, 3
                            ' voucher number, 4 amounts containing a minus sign, 5 all other
                            ' amounts.
                            DGV_CashDetails.ColumnCount = 6
                        Catch ex As Exception

                        End Try
                        ' The voucher's first row is added before any entry is read. The first
                        ' entry found in any of the three lists fills this row's ledger name and
                        ' amount, and every later entry gets a new row that repeats the date, type
                        ' and number.
                        DGV_CashDetails.Rows.Add()
                        RowCount = RowCount + 1
                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(0).Value = DT
                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(2).Value = VCHtype
                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(3).Value = VCHNumber
                        ' Entries are read from three places, in this order: LEDGERENTRIES.LIST,
                        ' ALLLEDGERENTRIES.LIST, and ACCOUNTINGALLOCATIONS.LIST inside
                        ' ALLINVENTORYENTRIES.LIST. All three are always read, so a voucher with
                        ' entries in more than one of them gets a row for each entry.
                        Dim LedgerEntries As XmlNodeList = transaction.SelectNodes("LEDGERENTRIES.LIST")
                        ' L1 counts entries across all three lists together and is not reset
                        ' between them, so only the voucher's very first entry fills the row added
                        ' above. Example: one LEDGERENTRIES entry and two ALLLEDGERENTRIES entries
                        ' give L1 values 0, 1 and 2, three rows, and a final RowCount of 3.
                        Dim L1 As Integer = 0
                        For Each LEDGERNAME As XmlNode In LedgerEntries
                            If L1 = 0 Then
                                Dim partyname As String = ""
                                Dim pAmt As String = ""
                                Try
                                    ' If LEDGERNAME is missing, the name stays empty and nothing
                                    ' is added to numList. If AMOUNT is missing, pAmt stays empty
                                    ' and the row's column 5 receives an empty string.
                                    partyname = LEDGERNAME.SelectSingleNode("LEDGERNAME").InnerText
                                    '===============
                                    numList.Add(LCase(partyname))
                                    '===============
                                    pAmt = LEDGERNAME.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(1).Value = partyname
                                ' The sign decides the column. An amount containing - goes to
                                ' column 4 with the sign removed; any other amount goes to column
                                ' 5. Example: -1500.00 becomes 1500.00 in column 4, while 1500.00
                                ' goes unchanged to column 5.
                                If pAmt.Contains("-") Then
                                    'Multi1
                                    If pAmt.Contains("=") Then
                                        ' An amount containing = keeps only the text after the
                                        ' first =, up to any second =. Example: 'X = -₹ 800.00'
                                        ' splits into 'X ' and ' -₹ 800.00', and removing '-₹ '
                                        ' leaves ' 800.00'. The leftover space and any other
                                        ' symbols are stripped in the clean-up pass after the
                                        ' loop.
                                        Dim Amt1 As String() = pAmt.Split("=")
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = Amt1(1).Replace("-₹ ", "")
                                    Else
                                        'Multi .....NO
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = pAmt.Replace("-", "")
                                    End If
                                Else
                                    'Multi2
                                    If pAmt.Contains("=") Then
                                        Dim Amt2 As String() = pAmt.Split("=")
                                        ' For a value without a minus sign, the prefix removed is
                                        ' ' ₹ ', with a space on each side. Any remaining
                                        ' non-digit text is left for the digit-only clean-up after
                                        ' the loop.
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = Amt2(1).Replace(" ₹ ", "")
                                    Else
                                        'Multi .....NO
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = pAmt
                                    End If
                                End If
                            Else
                                ' Every entry after the first gets its own new row carrying the
                                ' same date, voucher type and voucher number. RowCount grows with
                                ' each one, so the cash filter can remove the voucher's whole
                                ' group of rows.
                                Try
                                    DGV_CashDetails.Refresh()
                                    DGV_CashDetails.ColumnCount = 6
                                Catch ex As Exception

                                End Try
                                DGV_CashDetails.Rows.Add()
                                RowCount = RowCount + 1
                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(0).Value = DT
                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(2).Value = VCHtype
                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(3).Value = VCHNumber
                                Dim partyname As String = ""
                                Dim pAmt As String = ""
                                Try
                                    partyname = LEDGERNAME.SelectSingleNode("LEDGERNAME").InnerText
                                    '===============
                                    numList.Add(LCase(partyname))
                                    '===============
                                    pAmt = LEDGERNAME.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(1).Value = partyname
                                If pAmt.Contains("-") Then
                                    'Multi1
                                    If pAmt.Contains("=") Then
                                        Dim Amt1 As String() = pAmt.Split("=")
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = Amt1(1).Replace("-₹ ", "")
                                    Else
                                        'Multi .....NO
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = pAmt.Replace("-", "")
                                    End If
                                Else
                                    'Multi2
                                    If pAmt.Contains("=") Then
                                        Dim Amt2 As String() = pAmt.Split("=")
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = Amt2(1).Replace(" ₹ ", "")
                                    Else
                                        'Multi .....NO
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = pAmt
                                    End If
                                End If
                            End If
                            ' L1 is advanced after every entry, including entries whose name or
                            ' amount could not be read. Such an entry still takes the voucher's
                            ' first row if it comes first.
                            L1 = L1 + 1
                        Next
                        '=================================
                        Try
                            ' The same first-row and new-row logic runs for ALLLEDGERENTRIES.LIST,
                            ' continuing from the L1 that LEDGERENTRIES.LIST left. An error inside
                            ' this list stops reading only this list, for this voucher only.
                            Dim LedgerEntriesAll As XmlNodeList = transaction.SelectNodes("ALLLEDGERENTRIES.LIST")
                            For Each LEDGERNAME As XmlNode In LedgerEntriesAll
                                If L1 = 0 Then
                                    Dim partyname As String = ""
                                    Dim pAmt As String = ""
                                    Try
                                        partyname = LEDGERNAME.SelectSingleNode("LEDGERNAME").InnerText
                                        '===============
                                        numList.Add(LCase(partyname))
                                        '===============
                                        pAmt = LEDGERNAME.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(1).Value = partyname
                                    If pAmt.Contains("-") Then
                                        'Multi1
                                        If pAmt.Contains("=") Then
                                            Dim Amt1 As String() = pAmt.Split("=")
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = Amt1(1).Replace("-₹ ", "")
                                        Else
                                            'Multi .....NO
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = pAmt.Replace("-", "")
                                        End If
                                    Else
                                        'Multi2
                                        If pAmt.Contains("=") Then
                                            Dim Amt2 As String() = pAmt.Split("=")
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = Amt2(1).Replace(" ₹ ", "")
                                        Else
                                            'Multi .....NO
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = pAmt
                                        End If
                                    End If
                                Else
                                    Try
                                        DGV_CashDetails.Refresh()
                                        DGV_CashDetails.ColumnCount = 6
                                    Catch ex As Exception

                                    End Try
                                    DGV_CashDetails.Rows.Add()
                                    RowCount = RowCount + 1
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(0).Value = DT
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(2).Value = VCHtype
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(3).Value = VCHNumber
                                    Dim partyname As String = ""
                                    Dim pAmt As String = ""
                                    Try
                                        partyname = LEDGERNAME.SelectSingleNode("LEDGERNAME").InnerText
                                        '===============
                                        numList.Add(LCase(partyname))
                                        '===============
                                        pAmt = LEDGERNAME.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(1).Value = partyname
                                    If pAmt.Contains("-") Then
                                        'Multi1
                                        If pAmt.Contains("=") Then
                                            Dim Amt1 As String() = pAmt.Split("=")
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = Amt1(1).Replace("-₹ ", "")
                                        Else
                                            'Multi .....NO
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = pAmt.Replace("-", "")
                                        End If
                                    Else
                                        'Multi2
                                        If pAmt.Contains("=") Then
                                            Dim Amt2 As String() = pAmt.Split("=")
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = Amt2(1).Replace(" ₹ ", "")
                                        Else
                                            'Multi .....NO
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = pAmt
                                        End If
                                    End If
                                End If
                                L1 = L1 + 1
                            Next
                        Catch ex As Exception
                        End Try
                        '=================================
                        Try
                            ' Accounting allocations nested inside inventory entries are read
                            ' last, with the same rules. Each ALLINVENTORYENTRIES.LIST can hold
                            ' several allocations, and each allocation becomes a row.
                            Dim LedgerEntriesInv As XmlNodeList = transaction.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                            For Each LEDGERNAME As XmlNode In LedgerEntriesInv
                                If L1 = 0 Then
                                    Dim partyname As String = ""
                                    Dim pAmt As String = ""
                                    Try
                                        partyname = LEDGERNAME.SelectSingleNode("LEDGERNAME").InnerText
                                        '===============
                                        numList.Add(LCase(partyname))
                                        '===============
                                        pAmt = LEDGERNAME.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(1).Value = partyname
                                    If pAmt.Contains("-") Then
                                        'Multi1
                                        If pAmt.Contains("=") Then
                                            Dim Amt1 As String() = pAmt.Split("=")
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = Amt1(1).Replace("-₹ ", "")
                                        Else
                                            'Multi .....NO
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = pAmt.Replace("-", "")
                                        End If
                                    Else
                                        'Multi2
                                        If pAmt.Contains("=") Then
                                            Dim Amt2 As String() = pAmt.Split("=")
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = Amt2(1).Replace(" ₹ ", "")
                                        Else
                                            'Multi .....NO
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = pAmt
                                        End If
                                    End If
                                Else
                                    Try
                                        DGV_CashDetails.Refresh()
                                        DGV_CashDetails.ColumnCount = 6
                                    Catch ex As Exception

                                    End Try
                                    DGV_CashDetails.Rows.Add()
                                    RowCount = RowCount + 1
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(0).Value = DT
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(2).Value = VCHtype
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(3).Value = VCHNumber
                                    Dim partyname As String = ""
                                    Dim pAmt As String = ""
                                    Try
                                        partyname = LEDGERNAME.SelectSingleNode("LEDGERNAME").InnerText
                                        '===============
                                        numList.Add(LCase(partyname))
                                        '===============
                                        pAmt = LEDGERNAME.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(1).Value = partyname
                                    If pAmt.Contains("-") Then
                                        'Multi1
                                        If pAmt.Contains("=") Then
                                            Dim Amt1 As String() = pAmt.Split("=")
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = Amt1(1).Replace("-₹ ", "")
                                        Else
                                            'Multi .....NO
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = pAmt.Replace("-", "")
                                        End If
                                    Else
                                        'Multi2
                                        If pAmt.Contains("=") Then
                                            Dim Amt2 As String() = pAmt.Split("=")
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = Amt2(1).Replace(" ₹ ", "")
                                        Else
                                            'Multi .....NO
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = pAmt
                                        End If
                                    End If
                                End If
                                L1 = L1 + 1
                            Next
                        Catch ex As Exception
                        End Try
                        '===================================== to delete all other LOB after extraction based on INDEX location/position -STARTS

                        Try
                            ' This is the cash filter. numList holds every entry name of the
                            ' voucher in lower case, so a name containing Cash, CASH or cash
                            ' anywhere (for example Petty Cash A/c) keeps the voucher. Otherwise
                            ' all of the voucher's rows are removed.
                            Dim x() As Object = numList.ToArray()
                            If Not x.Any(Function(entry) entry.ToString.Contains("cash")) Then
                                ' Rows are removed from the end of the grid RowCount times. This
                                ' removes the right rows only because this voucher's rows are the
                                ' last RowCount rows added. A voucher with no readable entries has
                                ' RowCount 1 and an empty numList, so its single row is removed.
                                For L21 As Integer = 1 To RowCount
                                    DGV_CashDetails.Rows.RemoveAt(DGV_CashDetails.Rows.Count - 1)
                                Next
                            End If
                        Catch ex As Exception
                        End Try
                        '===================================== to delete all other LOB after extraction based on INDEX location/position -ENDS
                    Next
                Catch ex As Exception
                    ' The readable checked item is recorded, not the escaped Ledger. Rows already
                    ' added for earlier vouchers of this ledger stay in the grid; only the
                    ' vouchers not yet read are skipped.
                    Unread = Unread & vbCrLf & Selecteditem.ToString
                End Try
            Next
            ' One message lists every ledger that failed, each name on a new line after the prompt
            ' text.
            If Unread <> "" Then
                MessageBox.Show("Error in reading the Transactions of:" & Unread, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            '========CODING FOR REMOVING "-" FROM GRID- MultiCurrency related starts
            Try
                ' This pass runs over the whole grid after all ledgers are read. It leaves both
                ' amount columns as plain text made of digits and dots.
                For RowI = 0 To DGV_CashDetails.Rows.Count - 1
                    If DGV_CashDetails.Rows(RowI).Cells(4).Value IsNot Nothing Then
                        ' In column 4, minus signs are removed first, then every character other
                        ' than a digit or a dot. Example: ' 800.00' becomes '800.00', and
                        ' '1,200.50' becomes '1200.50'. A value with no digits at all becomes an
                        ' empty string.
                        DGV_CashDetails.Rows(RowI).Cells(4).Value = DGV_CashDetails.Rows(RowI).Cells(4).Value.ToString.Replace("-", "")
                        Dim str As String = CStr(DGV_CashDetails.Rows(RowI).Cells(4).Value)
                        If str <> Nothing Then
                            ' The loop walks the string as it was when the loop began. Each
                            ' Replace removes every occurrence of that character, so when a
                            ' removed character appears again later, the Replace finds nothing
                            ' more to remove.
                            For Each ch As Char In str
                                Select Case ch
                                    Case "."
                                    Case "0"
                                    Case "1"
                                    Case "2"
                                    Case "3"
                                    Case "4"
                                    Case "5"
                                    Case "6"
                                    Case "7"
                                    Case "8"
                                    Case "9"
                                    Case Else
                                        str = str.Replace(ch, String.Empty)
                                End Select
                            Next
                        End If

                        DGV_CashDetails.Rows(RowI).Cells(4).Value = str
                    End If
                    If DGV_CashDetails.Rows(RowI).Cells(5).Value IsNot Nothing Then
                        ' Column 5 gets the same digit-and-dot filter without a separate minus
                        ' step. A - here is still dropped, because it is not in the kept set.
                        Dim str2 As String = CStr(DGV_CashDetails.Rows(RowI).Cells(5).Value)
                        If str2 <> Nothing Then
                            For Each ch As Char In str2
                                Select Case ch
                                    Case "."
                                    Case "0"
                                    Case "1"
                                    Case "2"
                                    Case "3"
                                    Case "4"
                                    Case "5"
                                    Case "6"
                                    Case "7"
                                    Case "8"
                                    Case "9"
                                    Case Else
                                        str2 = str2.Replace(ch, String.Empty)
                                End Select
                            Next
                        End If
                        DGV_CashDetails.Rows(RowI).Cells(5).Value = str2
                    End If
                Next
            Catch ex As Exception
            End Try
            '========CODING FOR REMOVING "-" FROM GRID- MultiCurrency related ends
            DGV_CashDetails.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            ' This right alignment affects only the grid on the form. The sheet's alignment is set
            ' separately after pasting.
            DGV_CashDetails.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            ' No rows here means no checked ledger had a voucher with a cash ledger among its
            ' entries. A sheet is still added so the user sees No Records Found. The method then
            ' returns early without deleting test_Db.XML, without restoring ScreenUpdating or
            ' DisplayAlerts, and without running the final steps.
            If DGV_CashDetails.RowCount = 0 Then
                EndProgressBar()
                Try
                    ' Worksheets.Add with only the After argument places the new sheet right after
                    ' the active sheet and makes it the active sheet. That is why the lines that
                    ' follow work through ActiveSheet.
                    Dim xlSheetInp As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                    Dim FKeyPress As String = GFName
                    Try
                        ' The sheet is named Vch_ followed by ListOfSheetNames(GFName). If that
                        ' lookup fails or Excel rejects the name, the error is ignored and the
                        ' sheet keeps its default name.
                        SheetFileName = ListOfSheetNames(FKeyPress)
                        Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
                    Catch ex As Exception

                    End Try
                    ' The whole sheet is selected and cleared. Because the selection stays on the
                    ' whole sheet, the Bold step that follows makes every cell bold, not just A1.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception

                End Try
                Exit Sub
            End If
            ' The sheet is created and named as in the empty case, now on the normal path. A
            ' failure adding the sheet is not caught here; it goes to the outer catch, which
            ' reports it.
            Dim xlSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim KeyPress As String = GFName
            Try
                SheetFileName = ListOfSheetNames(KeyPress)
                Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName

            Catch ex As Exception

            End Try
            ' Delimiters runs after the sheet is added and before anything is written to it. Its
            ' errors are ignored.
            Try
                Delimiters()
            Catch ex As Exception

            End Try
            ' Row 1 receives the grid's column header texts, one per column. Since ColumnCount was
            ' set to 6, these fill A1:F1.
            If DGV_CashDetails.Columns.Count - 1 >= 0 Then
                For i As Integer = 0 To DGV_CashDetails.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, (i + 1)) = DGV_CashDetails.Columns(i).HeaderText.ToString()
                Next
            End If
            Dim a As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim m As Object = Reflection.Missing.Value
            With a
                .Range("A1", m).EntireRow.Font.Bold = True
            End With
            ' The grid is copied through the system clipboard. Header text is left out because row
            ' 1 already holds it, every cell is selected, and the resulting Unicode text is placed
            ' on the clipboard, replacing whatever the user had there.
            DGV_CashDetails.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            DGV_CashDetails.SelectAll()
            Dim s As String = TryCast(DGV_CashDetails.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
            Clipboard.SetText(s, TextDataFormat.UnicodeText)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A3").Select()
            ' Pasting at A3 leaves row 2 empty between the header row and the data.
            Globals.ThisAddIn.Application.ActiveSheet.Paste()
            '---------------
            releaseObject1(a)
            With Globals.ThisAddIn.Application.ActiveSheet.Tab
                .ColorIndex = 33
            End With
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
            ' Selecting row 2 before setting FreezePanes freezes everything above it, so the
            ' header row stays visible while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            '-------
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            With Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow
                .VerticalAlignment = XlVAlign.xlVAlignCenter
                .HorizontalAlignment = XlHAlign.xlHAlignCenter
                .font.bold = True
            End With
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            '--------
            For ColumnIndex = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                ' After autofit, any column wider than 80 is capped at 80 and set to wrap, so long
                ' names or narrations grow downward instead of sideways.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, ColumnIndex + 1).entirecolumn.select
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, ColumnIndex + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, ColumnIndex + 1).select()
            Next

            '------
            Try
                ' Column A, then columns D, E and F (Cells(1,4) to Cells(1,6)), are right-aligned
                ' here. This overrides the left alignment given to the used range and to column A
                ' just above.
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

            '===================================Giving comma seperator style for total column starts 
            Try
                ' Columns E and F hold grid columns 4 and 5, the two amount columns, and receive
                ' the Comma style.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try
            '===================================Giving comma seperator style for total column ends 
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Select

            EndProgressBar()
            Try
                ' The fallback file written for replies that would not parse is removed only on
                ' this path. Errors while deleting it, such as a locked file, are ignored.
                If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try
            ' FreezeHeaderRow runs outside any local Try. An error from it goes to the outer
            ' catch, which then skips the final steps below.
            FreezeHeaderRow()
            Try
                HormoniseColName()
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Select


        Catch ex As Exception
            ' Any error not caught further in restores both Excel settings and ends the progress
            ' bar before the message is shown. The grid keeps whatever rows had been added.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            EndProgressBar()
            MessageBox.Show("Error in extraction: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try
        ' These last steps run after a normal finish, but not after a caught failure or any
        ' Exit Sub above.
        Try
            EmpRow()
        Catch ex As Exception
        End Try
        Try
            ' Range and Selection here refer to the active sheet, which at this point is the sheet
            ' just filled, so the AutoFilter starts from its header cell A1.
            Globals.ThisAddIn.Application.Range("A1").Select
            Globals.ThisAddIn.Application.Selection.AutoFilter
        Catch ex As Exception

        End Try
    End Sub

End Class
