' For each ledger name in Ary_SalesAccountLedgers, this code builds an XML export request for that
' ledger's vouchers over a year range, fetches the reply through GlobalVariable1, repairs and
' cleans the text, and parses it. Only vouchers whose type is Journal are kept. Each ledger entry
' of a kept voucher becomes one row of DGV_CashDetails, holding date, ledger, type, number and an
' amount in one of two amount columns. After all ledgers are read, the amounts are stripped to
' digits and dots, and the grid is copied through the clipboard onto a new worksheet, which is
' then formatted. State is shared through GlobalVariable1 (request, folder path, sheet names) and
' the form fields Ledger and SheetFileName, and the grid is always filled before any sheet is
' created.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Xml
Imports Microsoft.Win32.TaskScheduler
Imports Microsoft.Office.Interop.Excel
Partial Public Class Frm_Audit_Exceptions
    Inherits System.Windows.Forms.Form


#Region "Purchase Transactions"




    ''' <summary>
    ''' The method returns nothing; its results are the rows of DGV_CashDetails and the new
    ''' worksheet. Errors inside one ledger, voucher or entry are mostly swallowed, so the next
    ''' record is still read. Only a failure while building or sending a request, or an error
    ''' outside the inner handlers, ends the run with a message.
    ''' </summary>
    Private Sub SalesTransactionsWithJournal()

        ' Screen redraws and Excel prompts are off for the whole run, so adding, clearing and
        ' pasting into sheets shows no flicker and no confirmation dialogs. Only the error
        ' handlers in this method switch them back on. The connection-error path restores
        ' ScreenUpdating alone, and the outer handler restores both.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        ' The data source is detached before the rows are cleared, because a DataGridView bound to
        ' a data source does not allow Rows.Clear. Clearing here also keeps rows from an earlier
        ' run out of this one.
        DGV_CashDetails.DataSource = Nothing
        DGV_CashDetails.Rows.Clear()

        Try
            GlobalVariable1.StartProgressBar1()
            ' One response holder serves every ledger; it is reset before each fetch and
            ' overwritten by each reply.
            Dim CashResponseXML As String = Nothing
            ' RequestXML is cleared only here, once before the loop. Inside the loop it is
            ' overwritten for each ledger only when one of the two source options is checked, and
            ' otherwise it keeps its last value.
            GlobalVariable1.RequestXML = Nothing

            ' Each ledger is handled on its own: its request, reply and parsed vouchers are
            ' finished before the next ledger starts, and all rows pile up in the one grid. An
            ' empty ledger list leaves the grid empty and leads to the No Records Found sheet.
            For Each item_ In Ary_SalesAccountLedgers
                ' Ledger is not declared in this method, so the escaped name built below stays in
                ' that shared field after each pass. Every later test or message that uses Ledger
                ' sees the escaped form, not the raw list entry.
                Ledger = item_.ToString()
                ' The name goes into an XML request, so characters are rewritten before it is
                ' embedded. Each check below runs in turn, so every listed character found is
                ' rewritten. The & check runs first, so the & of a numeric reference added below
                ' is never escaped a second time.
                If Ledger.Contains("&") Then
                    Try
                        Ledger = Ledger.Replace("&", "&amp;")
                    Catch ex As Exception
                    End Try
                End If
                ' Double quotes are removed, not escaped, because the name is placed between the
                ' literal quote marks written around it inside CHILDOF. For example, Sales "A" is
                ' requested as Sales A.
                If Ledger.Contains("""") Then
                    Try
                        Ledger = Ledger.Replace("""", "")
                    Catch ex As Exception
                    End Try
                End If
                ' Each accented letter in this run is swapped for the numeric character reference
                ' paired with it here, so those letters travel in the request as plain ASCII text.
                ' The reply repair below keys off these same references, so a letter added here
                ' needs a matching ElseIf branch there, and the reverse.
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
                ' Lowercase letters need their own checks because String.Contains and Replace
                ' compare ordinally and case-sensitively, so the check for 'Â' never matches 'â'.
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
                ' Angle brackets are escaped last, with no Try around them. Because this runs
                ' after the & step, the new '&lt;' and '&gt;' are never escaped again into
                ' '&amp;lt;'. A name such as A<B reaches the request as A&lt;B.
                Ledger = Ledger.Replace("<", "&lt;").Replace(">", "&gt;")
                Try
                    ' Both source options build the same request text; the choice only decides
                    ' whether RequestXML is assigned at all. The period runs from 1 April of
                    ' gReMinVal to 31 March of gReMaxVal, so 2022 and 2023 give "01/04/2022" to
                    ' "31/03/2023", each wrapped in quote marks. The FETCH list names
                    ' ALLLEDGERENTRIES.LIST, one of the entry lists the parser reads below.
                    If (Rb_TallyGateway.Checked = True) Then
                        GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>Vouchers of Party</ID></HEADER><BODY><DESC><STATICVARIABLES><EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=""Date"">""01/04/" + GlobalVariable1.gReMinVal + """</SVFROMDATE><SVTODATE TYPE=""Date"">""31/03/" + GlobalVariable1.gReMaxVal + """</SVTODATE></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No""><TYPE>VOUCHERS:LEDGER</TYPE><CHILDOF>""" + Ledger + """</CHILDOF><FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                    ElseIf (Rb_Custom.Checked = True) Then
                        GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>Vouchers of Party</ID></HEADER><BODY><DESC><STATICVARIABLES><EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=""Date"">""01/04/" + GlobalVariable1.gReMinVal + """</SVFROMDATE><SVTODATE TYPE=""Date"">""31/03/" + GlobalVariable1.gReMaxVal + """</SVTODATE></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No""><TYPE>VOUCHERS:LEDGER</TYPE><CHILDOF>""" + Ledger + """</CHILDOF><FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                    End If
                    ' RequestXML was assigned just above, so each call to Response_TallyRequest
                    ' follows the request build for this ledger. Whatever it returns, including
                    ' Nothing, replaces the previous ledger's reply.
                    CashResponseXML = Nothing
                    'Response XML is passing from TallyConnection Form-----------------------------------------
                    CashResponseXML = GlobalVariable1.Response_TallyRequest()
                    ' The whole repair sits inside one handler, so an error in the plain-replace
                    ' branch skips straight to HttpReplace and does not stop this ledger.
                    Try
                        ' This test uses the escaped name, so it only fires when the matching
                        ' branch above rewrote that letter. If the response is Nothing, Replace
                        ' throws, the error is swallowed here, and the Nothing check further down
                        ' skips this ledger.
                        If (Ledger.Contains("&#194;")) Then
                            Try
                                CashResponseXML = CashResponseXML.Replace("?", "Â")
                            Catch ex As Exception
                            End Try
                            Try
                                CashResponseXML = CashResponseXML.Replace("�", "Â")
                            Catch ex As Exception
                            End Try

                        ElseIf (Ledger.Contains("&#264;")) Then
                            Try
                                CashResponseXML = CashResponseXML.Replace("?", "Ĉ")
                            Catch ex As Exception
                            End Try
                            Try
                                CashResponseXML = CashResponseXML.Replace("�", "Ĉ")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#202;")) Then
                            Try
                                CashResponseXML = CashResponseXML.Replace("?", "Ê")
                            Catch ex As Exception
                            End Try
                            Try
                                CashResponseXML = CashResponseXML.Replace("�", "Ê")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#284;")) Then
                            Try
                                CashResponseXML = CashResponseXML.Replace("?", "Ĝ")
                            Catch ex As Exception
                            End Try
                            Try
                                CashResponseXML = CashResponseXML.Replace("�", "Ĝ")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#292;")) Then
                            Try
                                CashResponseXML = CashResponseXML.Replace("?", "Ĥ")
                            Catch ex As Exception
                            End Try
                            Try
                                CashResponseXML = CashResponseXML.Replace("�", "Ĥ")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#206;")) Then
                            Try
                                CashResponseXML = CashResponseXML.Replace("?", "Î")
                            Catch ex As Exception
                            End Try
                            Try
                                CashResponseXML = CashResponseXML.Replace("�", "Î")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#308;")) Then
                            Try
                                CashResponseXML = CashResponseXML.Replace("?", "Ĵ")
                            Catch ex As Exception
                            End Try
                            Try
                                CashResponseXML = CashResponseXML.Replace("�", "Ĵ")
                            Catch ex As Exception
                            End Try

                        ElseIf (Ledger.Contains("&#212;")) Then
                            Try
                                CashResponseXML = CashResponseXML.Replace("?", "Ô")
                            Catch ex As Exception
                            End Try
                            Try
                                CashResponseXML = CashResponseXML.Replace("�", "Ô")
                            Catch ex As Exception
                            End Try

                        ElseIf (Ledger.Contains("&#348;")) Then
                            Try
                                CashResponseXML = CashResponseXML.Replace("?", "Ŝ")
                            Catch ex As Exception
                            End Try
                            Try
                                CashResponseXML = CashResponseXML.Replace("�", "Ŝ")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#219;")) Then
                            Try
                                CashResponseXML = CashResponseXML.Replace("?", "Û")
                            Catch ex As Exception
                            End Try
                            Try
                                CashResponseXML = CashResponseXML.Replace("�", "Û")
                            Catch ex As Exception
                            End Try

                        ElseIf (Ledger.Contains("&#372;")) Then
                            Try
                                CashResponseXML = CashResponseXML.Replace("?", "Ŵ")
                            Catch ex As Exception
                            End Try
                            Try
                                CashResponseXML = CashResponseXML.Replace("�", "Ŵ")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#374;")) Then
                            Try
                                CashResponseXML = CashResponseXML.Replace("?", "Ŷ")
                            Catch ex As Exception
                            End Try
                            Try
                                CashResponseXML = CashResponseXML.Replace("�", "Ŷ")
                            Catch ex As Exception
                            End Try

                        ElseIf (Ledger.Contains("&#7824;")) Then
                            Try
                                CashResponseXML = CashResponseXML.Replace("?", "Ẑ")
                            Catch ex As Exception
                            End Try
                            Try
                                CashResponseXML = CashResponseXML.Replace("�", "Ẑ")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#226;")) Then
                            Try
                                CashResponseXML = CashResponseXML.Replace("?", "â")
                            Catch ex As Exception
                            End Try
                            Try
                                CashResponseXML = CashResponseXML.Replace("�", "â")
                            Catch ex As Exception
                            End Try

                        ElseIf (Ledger.Contains("&#265;")) Then
                            Try
                                CashResponseXML = CashResponseXML.Replace("?", "ĉ")
                            Catch ex As Exception
                            End Try
                            Try
                                CashResponseXML = CashResponseXML.Replace("�", "ĉ")
                            Catch ex As Exception
                            End Try

                        ElseIf (Ledger.Contains("&#234;")) Then
                            Try
                                CashResponseXML = CashResponseXML.Replace("?", "ê")
                            Catch ex As Exception
                            End Try
                            Try
                                CashResponseXML = CashResponseXML.Replace("�", "ê")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#285;")) Then
                            Try
                                CashResponseXML = CashResponseXML.Replace("?", "ĝ")
                            Catch ex As Exception
                            End Try
                            Try
                                CashResponseXML = CashResponseXML.Replace("�", "ĝ")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#293;")) Then
                            Try
                                CashResponseXML = CashResponseXML.Replace("?", "ĥ")
                            Catch ex As Exception
                            End Try
                            Try
                                CashResponseXML = CashResponseXML.Replace("�", "ĥ")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#238;")) Then
                            Try
                                CashResponseXML = CashResponseXML.Replace("?", "î")
                            Catch ex As Exception
                            End Try
                            Try
                                CashResponseXML = CashResponseXML.Replace("�", "î")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#309;")) Then
                            Try
                                CashResponseXML = CashResponseXML.Replace("?", "ĵ")
                            Catch ex As Exception
                            End Try
                            Try
                                CashResponseXML = CashResponseXML.Replace("�", "ĵ")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#244;")) Then
                            Try
                                CashResponseXML = CashResponseXML.Replace("?", "ô")
                            Catch ex As Exception
                            End Try
                            Try
                                CashResponseXML = CashResponseXML.Replace("�", "ô")
                            Catch ex As Exception
                            End Try

                        ElseIf (Ledger.Contains("&#349;")) Then
                            Try
                                CashResponseXML = CashResponseXML.Replace("?", "ŝ")
                            Catch ex As Exception
                            End Try
                            Try
                                CashResponseXML = CashResponseXML.Replace("�", "ŝ")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#251;")) Then
                            Try
                                CashResponseXML = CashResponseXML.Replace("?", "û")
                            Catch ex As Exception
                            End Try
                            Try
                                CashResponseXML = CashResponseXML.Replace("�", "û")
                            Catch ex As Exception
                            End Try

                        ElseIf (Ledger.Contains("&#373;")) Then
                            Try
                                CashResponseXML = CashResponseXML.Replace("?", "ŵ")
                            Catch ex As Exception
                            End Try
                            Try
                                CashResponseXML = CashResponseXML.Replace("�", "ŵ")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#375;")) Then
                            Try
                                CashResponseXML = CashResponseXML.Replace("?", "ŷ")
                            Catch ex As Exception
                            End Try
                            Try
                                CashResponseXML = CashResponseXML.Replace("�", "ŷ")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#7825;")) Then
                            Try
                                CashResponseXML = CashResponseXML.Replace("?", "ẑ")
                            Catch ex As Exception
                            End Try
                            Try
                                CashResponseXML = CashResponseXML.Replace("�", "ẑ")
                            Catch ex As Exception
                            End Try

                        Else
                            ' When the name has none of the listed letters, every '?' in the reply
                            ' is deleted instead, so "Sales?" becomes "Sales". Unlike the branches
                            ' above, this Replace has no inner Try, so a Nothing reply throws here
                            ' and is caught by the surrounding handler.
                            CashResponseXML = CashResponseXML.Replace("?", "")
                        End If
                    Catch ex As Exception
                    End Try
                    ' HttpReplace takes no arguments, so it cannot change CashResponseXML, which
                    ' is local to this method. Any error it raises is ignored.
                    Try
                        'Below code is used to replace API value based on external value-----------------------------------
                        GlobalVariable1.HttpReplace()
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    ' A failure while building the request or inside Response_TallyRequest stops
                    ' the whole method, not just this ledger. The progress bar is closed, the
                    ' message is shown, and ScreenUpdating is switched back on while DisplayAlerts
                    ' stays off. Rows from earlier ledgers stay in the grid, no worksheet is
                    ' written, and the EmpRow and AutoFilter steps at the end are skipped.
                    GlobalVariable1.EndProgressBar()
                    MessageBox.Show("Error in Tally Connection: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try

                ' HttpReplace runs a second time here, outside the request handler, for every
                ' ledger that gets this far; its errors are also ignored.
                Try
                    ' Below code is used to replace API value based on external value---------------------------------------
                    GlobalVariable1.HttpReplace()

                Catch ex As Exception
                End Try
                ' The progress bar is ended on every pass of the loop, before the status message
                ' for the current ledger is shown.
                GlobalVariable1.EndProgressBar()
                ' The message shows the escaped name, so "A & B" appears as "A &amp; B".
                Call PRISAREX_PF.processThread.Show("Extracting " + Ledger + " Transactions...Please wait...")
                'End of the Below code---------------------
                If CashResponseXML = Nothing Then
                    GlobalVariable1.EndProgressBar()
                    Continue For
                End If
                'Here we are removing end line value form Response XML------------------
                Try
                    Dim input As String = CashResponseXML
                    ' Encoded line breaks and &quot; entities are deleted outright, not turned
                    ' into spaces, so text on either side of a break runs together. For example,
                    ' "a&#13;&#10;b" becomes "ab".
                    Dim pattern As New System.Text.RegularExpressions.Regex("&#13;&#10;|&#10;|&#13;|&quot;", System.Text.RegularExpressions.RegexOptions.Compiled)
                    Dim result As String
                    ' Replace the matches with spaces.    
                    result = pattern.Replace(input, "")
                    CashResponseXML = result
                Catch ex As Exception
                End Try
                Try
                    ' Chr(5) is a control character that XML 1.0 does not allow in a document, so
                    ' it is turned into a space before parsing. Left in place, it would make the
                    ' in-memory load fail and send the ledger down the file fallback.
                    CashResponseXML = CashResponseXML.Replace(Chr(5), " ")
                Catch ex As Exception
                End Try
                'Loading Response XML - CashResponseXML hence got response from Tallyconnection Form--------------
                Try
                    ' A fresh XmlDocument is built for each ledger, so vouchers from different
                    ' ledgers are never in one tree.
                    Dim Dataordering As New XmlDocument
                    'This below code used for Loading CashResponseXML into the data ordering object. During the loading we are handling xml conversion error(Invalid Charector) handle by the catch content-----------------------------'
                    Try
                        ' If the string does not parse, GetNewXMLFile is given the response and
                        ' the document is read from test_Db.XML instead. If that load also fails,
                        ' the handler for this ledger names it in a message and the ledger
                        ' contributes no rows.
                        Dataordering.Load(New StringReader(CashResponseXML))
                    Catch ex As Exception
                        GetNewXMLFile(CashResponseXML)
                        Dataordering.Load(GlobalVariable1.pfFolderPath + "\PRISAREX\T_CAAT\test_Db.XML")
                    End Try
                    Dim FADataOrdering As XmlNodeList
                    ' The absolute XPath picks VOUCHER elements only at
                    ' ENVELOPE/BODY/DATA/COLLECTION. A reply with any other shape gives an empty
                    ' list and no rows, without an error. Nothing here removes duplicates across
                    ' ledgers, so a voucher returned for two ledgers adds its rows twice.
                    FADataOrdering = Dataordering.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")
                    ' Vouchers are read in document order and rows are appended at the end of the
                    ' grid. The grid order is therefore ledger order, then voucher order within
                    ' each reply.
                    For Each FADataList As XmlNode In FADataOrdering
                        'Voucher number extracting----------------
                        Dim dtDt As String = ""
                        Dim VchTyp As String = ""
                        Dim VchNo As String = ""
                        ' DtStr starts as Nothing, so a voucher with an empty DATE gets an empty
                        ' date cell instead of an error.
                        Dim DtStr As String = Nothing
                        ' Type and date are read before the number. If VOUCHERTYPENAME is missing,
                        ' SelectSingleNode returns Nothing and the InnerText access throws, so the
                        ' date and number reads are skipped too.
                        Try
                            VchTyp = FADataList.SelectSingleNode("VOUCHERTYPENAME").InnerText
                            dtDt = FADataList.SelectSingleNode("DATE").InnerText
                            Try
                                ' Only vouchers whose type is exactly "Journal" are kept, and the
                                ' comparison is case-sensitive. If DATE or VOUCHERTYPENAME is
                                ' missing, the error is swallowed before this test, and the same
                                ' test after this block still drops any voucher not of that type.
                                If (VchTyp <> "Journal") Then
                                    Continue For
                                End If
                            Catch ex As Exception
                            End Try
                            ' VOUCHERNUMBER is read only for Journal vouchers. If it is missing,
                            ' VchNo stays empty and the row is still written.
                            VchNo = FADataList.SelectSingleNode("VOUCHERNUMBER").InnerText
                        Catch ex As Exception
                        End Try
                        If (VchTyp <> "Journal") Then
                            Continue For
                        End If

                        'Convert date formate as dd/mm/yyyy
                        Try
                            ' DATE is read as eight characters in year, month, day order. For
                            ' "20230415", the CDate check text is "15/04/2023", and the final text
                            ' is "15 ", then getMonthName's result for "04", then " 2023". The
                            ' CDate result is overwritten on the next line, so it only decides
                            ' whether the Try succeeds, and the handler builds the same text
                            ' either way.
                            If (Not dtDt Is Nothing AndAlso dtDt <> "") Then
                                DtStr = CStr(CDate(dtDt.Substring(6, 2) & "/" & dtDt.Substring(4, 2) & "/" & dtDt.Substring(0, 4)))
                                DtStr = dtDt.Substring(6, 2) & " " & getMonthName(dtDt.Substring(4, 2)) & " " & dtDt.Substring(0, 4)
                            End If
                        Catch ex As Exception
                            ' If DATE is shorter than eight characters, Substring throws again
                            ' here with no inner handler. The per-ledger handler then shows a
                            ' message, and the rest of this ledger's vouchers are skipped. This
                            ' voucher's row has not been added yet.
                            DtStr = dtDt.Substring(6, 2) & " " & getMonthName(dtDt.Substring(4, 2)) & " " & dtDt.Substring(0, 4)
                        End Try

                        'Extract Debit and Credit amount and Adding the values to the DataGrid View-----------------
                        Try
                            ' ColumnCount is set to 6 before every new row. On the first row this
                            ' creates the six columns that the cell indexes 0 to 5 below rely on,
                            ' and later calls leave a six-column grid as it is.
                            DGV_CashDetails.Refresh()
                            DGV_CashDetails.ColumnCount = 6
                        Catch ex As Exception
                        End Try
                        ' This first row belongs to the voucher itself. The first entry found in
                        ' any of the three entry lists fills its ledger and amount cells, and each
                        ' later entry gets a new row; RowCount - 1 reaches the row just added.
                        DGV_CashDetails.Rows.Add()

                        'Extract Debit and Credit amount and Adding the values to the DataGrid View-----------------
                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(0).Value = DtStr
                        ' Columns 0 to 3 hold date, ledger name, voucher type and voucher number.
                        ' Column 4 gets amounts that contain a minus sign, and column 5 gets all
                        ' others, so each row fills only one of the two amount columns.
                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(2).Value = VchTyp
                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(3).Value = VchNo
                        Dim NodeListOrd As XmlNodeList
                        NodeListOrd = FADataList.SelectNodes("LEDGERENTRIES.LIST")
                        ' CNT counts entries across all three lists of this voucher and is not
                        ' reset between them, so only the very first entry found shares the
                        ' voucher's first row. For a voucher with two LEDGERENTRIES.LIST entries
                        ' and one ALLLEDGERENTRIES.LIST entry, CNT runs 0, 1, 2 and the grid gets
                        ' three rows. A voucher with no entries keeps one row with empty ledger
                        ' and amount cells.
                        Dim CNT As Integer = 0
                        For Each NodeList As XmlNode In NodeListOrd
                            If (CNT = 0) Then
                                Dim LedName As String = ""
                                Dim AMT As String = ""
                                ' If LEDGERNAME is missing, the read throws before AMOUNT is read,
                                ' so both stay empty. If only AMOUNT is missing, the name is kept
                                ' and the amount stays empty.
                                Try
                                    LedName = NodeList.SelectSingleNode("LEDGERNAME").InnerText
                                    AMT = NodeList.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(1).Value = CStr(LedName)
                                ' A minus sign anywhere in the text sends the amount to column 4.
                                ' Without '=', every '-' is removed, so "-1500.00" becomes
                                ' "1500.00". With '=', only the text after the first '=' is kept
                                ' and "-₹ " is dropped: "x = -₹ 200" splits into "x " and " -₹
                                ' 200", leaving " 200". The cleanup after the loop strips the
                                ' leading space.
                                If (AMT.Contains("-") = True) Then
                                    If (AMT.Contains("=")) Then
                                        Dim DrAmt As String() = AMT.Split("="c)
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = DrAmt(1).Replace("-₹ ", "")
                                    Else
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = AMT.Replace("-", "")
                                    End If

                                Else
                                    ' Amounts with no minus sign go to column 5. With '=', the
                                    ' part after the first '=' loses " ₹ " together with its
                                    ' leading space, so "x = ₹ 300" leaves "300". Without '=', the
                                    ' text is stored unchanged and cleaned later.
                                    If (AMT.Contains("=")) Then
                                        Dim DrAmt As String() = AMT.Split("="c)
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = DrAmt(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = AMT
                                    End If
                                End If
                            Else
                                ' Every entry after the first gets a new row with the voucher's
                                ' date, type and number repeated, so every row on the sheet
                                ' carries them.
                                Try
                                    DGV_CashDetails.Refresh()
                                    DGV_CashDetails.ColumnCount = 6
                                Catch ex As Exception
                                End Try
                                DGV_CashDetails.Rows.Add()
                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(0).Value = DtStr
                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(2).Value = VchTyp
                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(3).Value = VchNo
                                Dim LedNameb As String = ""
                                Dim AMTb As String = ""
                                Try
                                    LedNameb = NodeList.SelectSingleNode("LEDGERNAME").InnerText
                                    AMTb = NodeList.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(1).Value = CStr(LedNameb)
                                If (AMTb.Contains("-") = True) Then
                                    If (AMTb.Contains("=")) Then
                                        Dim DrAmtb As String() = AMTb.Split("="c)
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = DrAmtb(1).Replace("-₹ ", "")
                                    Else
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = AMTb.Replace("-", "")
                                    End If

                                Else
                                    If (AMTb.Contains("=")) Then
                                        Dim DrAmtb As String() = AMTb.Split("="c)
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = DrAmtb(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = AMTb
                                    End If
                                End If
                            End If
                            CNT += 1
                        Next
                        ' ALLLEDGERENTRIES.LIST entries are written exactly like
                        ' LEDGERENTRIES.LIST above and continue the same CNT. This list has its
                        ' own Try, so an error here stops only the rest of this list, and the
                        ' inventory allocations below are still read.
                        Try
                            Dim NodeListOrdB As XmlNodeList
                            NodeListOrdB = FADataList.SelectNodes("ALLLEDGERENTRIES.LIST")
                            For Each NodeList As XmlNode In NodeListOrdB
                                ' CNT is still 0 here only when the voucher had no
                                ' LEDGERENTRIES.LIST entries. In that case this list's first entry
                                ' fills the voucher's first row.
                                If (CNT = 0) Then
                                    Dim LedName As String = ""
                                    Dim AMT As String = ""
                                    Try
                                        LedName = NodeList.SelectSingleNode("LEDGERNAME").InnerText
                                        AMT = NodeList.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(1).Value = CStr(LedName)
                                    If (AMT.Contains("-") = True) Then
                                        If (AMT.Contains("=")) Then
                                            Dim DrAmt As String() = AMT.Split("="c)
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = DrAmt(1).Replace("-₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = AMT.Replace("-", "")
                                        End If

                                    Else
                                        If (AMT.Contains("=")) Then
                                            Dim DrAmt As String() = AMT.Split("="c)
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = DrAmt(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = AMT
                                        End If
                                    End If
                                Else
                                    Try
                                        DGV_CashDetails.Refresh()
                                        DGV_CashDetails.ColumnCount = 6
                                    Catch ex As Exception
                                    End Try
                                    DGV_CashDetails.Rows.Add()
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(0).Value = DtStr
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(2).Value = VchTyp
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(3).Value = VchNo
                                    Dim LedNameb As String = ""
                                    Dim AMTb As String = ""
                                    Try
                                        LedNameb = NodeList.SelectSingleNode("LEDGERNAME").InnerText
                                        AMTb = NodeList.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(1).Value = CStr(LedNameb)
                                    If (AMTb.Contains("-") = True) Then
                                        If (AMTb.Contains("=")) Then
                                            Dim DrAmtb As String() = AMTb.Split("="c)
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = DrAmtb(1).Replace("-₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = AMTb.Replace("-", "")
                                        End If
                                    Else
                                        If (AMTb.Contains("=")) Then
                                            Dim DrAmtb As String() = AMTb.Split("="c)
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = DrAmtb(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = AMTb
                                        End If
                                    End If
                                End If
                                CNT += 1
                            Next
                        Catch ex As Exception
                        End Try
                        Try

                            Dim NodeListOrdC As XmlNodeList
                            ' This path goes two levels down, taking each
                            ' ACCOUNTINGALLOCATIONS.LIST under every ALLINVENTORYENTRIES.LIST of
                            ' the voucher. Those entries are written the same way and still share
                            ' CNT with both lists above.
                            NodeListOrdC = FADataList.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                            For Each NodeList As XmlNode In NodeListOrdC
                                ' CNT is 0 here only when neither earlier list had an entry for
                                ' this voucher.
                                If (CNT = 0) Then
                                    Dim LedName As String = ""
                                    Dim AMT As String = ""
                                    Try
                                        LedName = NodeList.SelectSingleNode("LEDGERNAME").InnerText
                                        AMT = NodeList.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(1).Value = CStr(LedName)
                                    If (AMT.Contains("-") = True) Then
                                        If (AMT.Contains("=")) Then
                                            Dim DrAmt As String() = AMT.Split("="c)
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = DrAmt(1).Replace("-₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = AMT.Replace("-", "")
                                        End If

                                    Else
                                        If (AMT.Contains("=")) Then
                                            Dim DrAmt As String() = AMT.Split("="c)
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = DrAmt(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = AMT
                                        End If
                                    End If
                                Else

                                    Try
                                        DGV_CashDetails.Refresh()
                                        DGV_CashDetails.ColumnCount = 6
                                    Catch ex As Exception
                                    End Try
                                    DGV_CashDetails.Rows.Add()
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(0).Value = DtStr
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(2).Value = VchTyp
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(3).Value = VchNo
                                    Dim LedNameb As String = ""
                                    Dim AMTb As String = ""
                                    Try
                                        LedNameb = NodeList.SelectSingleNode("LEDGERNAME").InnerText
                                        AMTb = NodeList.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(1).Value = CStr(LedNameb)
                                    If (AMTb.Contains("-") = True) Then
                                        If (AMTb.Contains("=")) Then
                                            Dim DrAmtb As String() = AMTb.Split("="c)
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = DrAmtb(1).Replace("-₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = AMTb.Replace("-", "")
                                        End If
                                    Else
                                        If (AMTb.Contains("=")) Then
                                            Dim DrAmtb As String() = AMTb.Split("="c)
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = DrAmtb(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = AMTb
                                        End If
                                    End If
                                End If
                                CNT += 1
                            Next
                        Catch ex As Exception
                        End Try

                    Next

                Catch ex As Exception
                    ' This handler covers the whole parse of one ledger's reply: a failed fallback
                    ' load, a short date or a grid error. It ends that ledger with a message
                    ' naming the raw list entry item_, not the escaped Ledger text, and the loop
                    ' moves on to the next ledger. Rows added before the error stay in the grid.
                    MessageBox.Show("Error in reading " & item_.ToString & " transactions: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Try
            Next
            Try
                ' Cleanup runs once over every row after all ledgers are read. Column 4 first
                ' loses any '-', then both amount columns keep only digits and '.', so "₹
                ' 1,500.00" becomes "1500.00". For Each walks the string as it was when the loop
                ' began, so Val7 can be changed inside the loop, and each Replace removes every
                ' copy of that character.
                For i = 0 To DGV_CashDetails.Rows.Count - 1
                    If Not DGV_CashDetails.Rows(i).Cells(4).Value Is Nothing Then
                        DGV_CashDetails.Rows(i).Cells(4).Value = DGV_CashDetails.Rows(i).Cells(4).Value.ToString.Replace("-", "")
                        Dim Val7 As String = DGV_CashDetails.Rows(i).Cells(4).Value
                        ' Val7 <> Nothing is false for an empty string too, so empty amounts are
                        ' written back unchanged.
                        If Val7 <> Nothing Then
                            For Each c As Char In Val7
                                Select Case c
                                    Case "."c, "0"c To "9"c
                                    Case Else
                                        Val7 = Val7.Replace(c, String.Empty)
                                End Select
                            Next
                        End If
                        DGV_CashDetails.Rows(i).Cells(4).Value = Val7
                    End If
                    If Not DGV_CashDetails.Rows(i).Cells(5).Value Is Nothing Then
                        Dim Val7 As String = DGV_CashDetails.Rows(i).Cells(5).Value
                        If Val7 <> Nothing Then
                            For Each c As Char In Val7
                                Select Case c
                                    Case "."c, "0"c To "9"c
                                    Case Else
                                        Val7 = Val7.Replace(c, String.Empty)
                                End Select
                            Next
                        End If
                        DGV_CashDetails.Rows(i).Cells(5).Value = Val7
                    End If
                Next
            Catch ex As Exception
            End Try

            ' This alignment affects only the grid's display, because the sheet gets the values as
            ' clipboard text.
            DGV_CashDetails.Columns.Item(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_CashDetails.Columns.Item(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            ' The same literal is passed to ListOfSheetNames below to look up the suffix used in
            ' the sheet name.
            GlobalVariable1.GFName = "SalesTransAccountingJV"
            ' An empty grid still produces a sheet: it is added after the active sheet, named when
            ' the lookup succeeds, cleared, and holds No Records Found in A1. Both exits on this
            ' path leave ScreenUpdating and DisplayAlerts off and skip the EmpRow and AutoFilter
            ' steps at the end.
            If DGV_CashDetails.RowCount = 0 Then
                GlobalVariable1.EndProgressBar()
                Try
                    ' Worksheets.Add with only the After argument puts the new sheet right after
                    ' the current active sheet and makes it active, so every ActiveSheet reference
                    ' that follows means the new sheet.
                    Dim mySheetjv1 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                    Dim GF_Name_jv1 As String = "SalesTransAccountingJV"
                    Try
                        ' If the lookup or the rename fails, for example because a sheet with that
                        ' name already exists, the error is ignored and the sheet keeps Excel's
                        ' default name.
                        SheetFileName = GlobalVariable1.ListOfSheetNames(GF_Name_jv1)
                        Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
                    Catch ex As Exception
                    End Try
                    ' Selecting every cell and clearing it leaves the whole sheet as the
                    ' Selection. ClearContents removes values but keeps formatting, and the Bold
                    ' setting below applies to every cell, not just A1.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Exit Sub
                Catch ex As Exception
                End Try
                Exit Sub
            End If
            ' The results sheet is created only after every ledger has been read, and it goes
            ' right after whichever sheet is active at this point.
            Dim mySheet321 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

            Dim GF_Name_jv3 As String = "SalesTransAccountingJV"
            Try
                ' Naming works as in the empty case: on failure the sheet keeps its default name
                ' and the run goes on.
                SheetFileName = GlobalVariable1.ListOfSheetNames(GF_Name_jv3)
                Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
            Catch ex As Exception
            End Try
            Try
                Call GlobalVariable1.Delimiters()
            Catch ex As Exception
            End Try

            'A Test worksheet was added----------
            Dim Xsht As Integer
            ' Row 1 gets the grid's header texts, one cell per grid column.
            For Xsht = 0 To DGV_CashDetails.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, Xsht + 1) = DGV_CashDetails.Columns(Xsht).HeaderText.ToString()
            Next
            ' Mn holds the active sheet as a late-bound Object, and Mn1 is Missing.Value.
            ' Range("A1", Missing) therefore addresses A1 alone, and EntireRow makes all of row 1
            ' bold.
            Dim Mn As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim Mn1 As Object = System.Reflection.Missing.Value
            With Mn
                .Range("A1", Mn1).EntireRow.Font.Bold = True
                ' The rows reach Excel through the system clipboard. Headers are left out because
                ' row 1 is already written, the whole grid is selected, and its content is taken
                ' as Unicode text with cells split by tabs and rows by line breaks. Pasting at A3
                ' lets Excel split the text into columns and leaves row 2 empty. Whatever was on
                ' the clipboard before is replaced.
                DGV_CashDetails.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                Call DGV_CashDetails.SelectAll()
                ' If the content does not come back as a String, TryCast gives Nothing,
                ' Clipboard.SetText throws, and the outer handler ends the run with a message.
                Dim vDataToClipboard As String = TryCast(DGV_CashDetails.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Call Clipboard.SetText(vDataToClipboard, TextDataFormat.UnicodeText)
                Globals.ThisAddIn.Application.ActiveSheet.Range("A3").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Paste()
            End With

            releaseObject1(Mn)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            ' Alignment is set in layers: the used range top-left first, then column A left, then
            ' row 1 centred. Each later setting overrides earlier ones for the cells it covers,
            ' and column A and columns D to F are later set to right alignment.
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
            ' FreezePanes freezes the rows above the selected row, so selecting row 2 keeps the
            ' header row in view while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            ' Each used column is checked after AutoFit. Any column wider than 80 is narrowed to
            ' 80 and set to wrap, so long text takes several lines instead of making one very wide
            ' column.
            For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select()

                If (Globals.ThisAddIn.Application.Selection.ColumnWidth > 80) Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select()
            Next
            ' Column A, which holds the date text, and columns D to F, which hold the voucher
            ' number and the two amounts, are right-aligned, overriding the earlier left
            ' alignment. Application.Cells without a sheet still refers to the active sheet.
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
                'Filter column cash credit and debit column-----------------------
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception
            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            GlobalVariable1.EndProgressBar()
            Try
                'Delete Formulizer File Name from the directory

                If System.IO.File.Exists(GlobalVariable1.pfFolderPath + "\PRISAREX\T_CAAT\test_Db.XML") = True Then
                    System.IO.File.Delete(GlobalVariable1.pfFolderPath + "\PRISAREX\T_CAAT\test_Db.XML")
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
            ' Any unhandled error in the run ends here with a message shown, after screen
            ' updating and alerts are switched back on.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            GlobalVariable1.EndProgressBar()
            MessageBox.Show("Error: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
        ' EmpRow and AutoFilter run after both a normal finish and the outer error handler, but
        ' not after the Exit Sub paths above.
        Try
            EmpRow()
        Catch ex As Exception
        End Try
        Try
            Globals.ThisAddIn.Application.Range("A1").Select()
            ' With no arguments, Range.AutoFilter switches filtering on or off for the block of
            ' cells around A1 of the active sheet, so calling it on a sheet that already has a
            ' filter removes that filter.
            Globals.ThisAddIn.Application.Selection.AutoFilter()
        Catch ex As Exception
        End Try
    End Sub

#End Region

End Class
