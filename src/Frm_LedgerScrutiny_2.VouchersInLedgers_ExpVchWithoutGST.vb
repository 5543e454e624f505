' For each ledger checked in Chk_SelectLedger, builds an XML export request for that ledger's
' vouchers, gets the reply from Response_TallyRequest, repairs and cleans the text, and parses it
' with XmlDocument. Every ledger entry of each voucher becomes one row of DGV_DisplayExt. When any
' entry name of a voucher mentions IGST, CGST or SGST, the voucher number is blanked on all of
' that voucher's rows. After the loop the two amount columns are reduced to digits and dots, the
' grid is pasted through the clipboard into a new worksheet from A3, and the sheet is formatted.
' An AutoFilter on column D then deletes the rows with a blank voucher number, so the rows left
' belong to numbered vouchers whose entries named no GST ledger. Form fields such as Ledger,
' RequestXML, LedgerNameContainsGST and SheetFileName carry state between these steps and the
' other methods called.
Imports System
Imports System.IO
Imports System.Xml
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices.Marshal

Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Net.Mail
Imports System.Net.NetworkInformation

Imports System.Text.RegularExpressions
Imports WINCER_PF

Partial Public Class Frm_LedgerScrutiny_2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rows are only ever appended to DGV_DisplayExt here, never cleared, so any rows already in
    ''' the grid when this runs are exported along with the new ones. The radio buttons and the two
    ''' date pickers are read inside the ledger loop, once per ledger.
    ''' </summary>
    Private Sub VouchersInLedgers_ExpVchWithoutGST()
        processThread.Show("Extracting the Results...Please wait...")

        ' Screen updating and alerts stay off for the run, so Excel does not redraw while sheets
        ' are added and formatted, and it does not ask for confirmation when a sheet is deleted.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        Try
            StartProgressBar1()
            Dim GSTXML As String = Nothing

            ' RequestXML is a shared field and is cleared once, before the loop, not per ledger.
            ' If neither Rb_TallyGateway nor Rb_Custom is checked, no request is built, so
            ' RequestXML stays Nothing for the first ledger and keeps the previous ledger's
            ' request for later ones.
            RequestXML = Nothing

            ' Checked items are handled in the order CheckedItems lists them, and each item's
            ' ToString text is the ledger name. With nothing checked the loop does not run and the
            ' grid gains no rows, so the "No Records Found" sheet is produced unless the grid
            ' already held rows.
            For Each lvItem3 As Object In Chk_SelectLedger.CheckedItems

                ' Ledger is a form field, not a local, so after escaping it keeps the escaped
                ' name. That value is read again by the reply repair, the progress message and the
                ' error message.
                Ledger = lvItem3.ToString

                ' The name goes inside the CHILDOF element of an XML request, so "&", "<" and ">"
                ' must become "&amp;", "&lt;" and "&gt;" for the request to be well-formed. Double
                ' quotes are removed because the name is wrapped in quotes there. The listed
                ' accented letters become numeric character references. Each check below runs in
                ' turn, so every listed character found is replaced.
                If Ledger.Contains("&") Then
                    ' Ampersands must be escaped first. Every later replacement inserts a
                    ' reference that starts with "&", and escaping "&" afterwards would turn
                    ' "&lt;" into "&amp;lt;".
                    Try
                        Ledger = Ledger.Replace("&", "&amp;")
                    Catch ex As Exception

                    End Try
                End If
                ' For example, the name R&D <Misc> becomes R&amp;D &lt;Misc&gt; after this line
                ' and the one above.
                Ledger = Ledger.Replace("<", "&lt;").Replace(">", "&gt;")
                If Ledger.Contains("""") Then
                    Try
                        Ledger = Ledger.Replace("""", "")
                    Catch ex As Exception

                    End Try
                End If
                ' The reference written here is the same text that the reply repair after
                ' Response_TallyRequest searches Ledger for. The letter and reference pairs in the
                ' two blocks must therefore be changed together.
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
                ' The lowercase letters get the same treatment. The tests are independent Ifs, not
                ' an ElseIf chain, so a name holding both Â and â has both turned into references.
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

                ' Any exception while building the request or calling Response_TallyRequest
                ' reaches this block's handler, which ends the whole method. Later ledgers are
                ' then not fetched and no worksheet is created.
                Try

                    ' Both branches build the same request. The Rb_Custom one adds SVFROMDATE and
                    ' SVTODATE from the two date pickers, while the Rb_TallyGateway one carries no
                    ' date range.
                    If Rb_TallyGateway.Checked = True Then

                        ' The collection is declared inline in the request. TYPE and CHILDOF carry
                        ' its type and the escaped ledger name, which sits between literal double
                        ' quotes, and FETCH lists the fields asked for. The parser below also
                        ' reads fields not in FETCH, such as VOUCHERTYPENAME and VOUCHERNUMBER;
                        ' when one is absent from the reply, its variable keeps its default.
                        RequestXML = "<ENVELOPE>" & _
                                                    "<HEADER>" & _
                                                    "<VERSION>1</VERSION>" & _
                                                    "<TALLYREQUEST>Export</TALLYREQUEST>" & _
                                                    "<TYPE>Collection</TYPE>" & _
                                                    "<ID>Vouchers of Party</ID>" & _
                                                    "</HEADER>" & _
                                                    "<BODY>" & _
                                                    "<DESC>" & _
                                                    "<STATICVARIABLES>" & _
                                                    "<EXPLODEFLAG>Yes</EXPLODEFLAG>" & _
                                                    "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & _
                                                    "</STATICVARIABLES>" & _
                                                    "<TDL>" & _
                                                    "<TDLMESSAGE>" & _
                                                    "<COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No"">" & _
                                                    "<TYPE>VOUCHERS:LEDGER</TYPE>" & _
                                                    "<CHILDOF>""" & Ledger & """</CHILDOF>" & _
                                                    "<FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH>" & _
                                                    "</COLLECTION>" & _
                                                    "</TDLMESSAGE>" & _
                                                    "</TDL>" & _
                                                    "</DESC>" & _
                                                    "</BODY>" & _
                                                    "</ENVELOPE>"

                    ElseIf Rb_Custom.Checked = True Then

                        ' The dates go in as day/month/year with no zero padding, wrapped in
                        ' double quotes inside the element. For example, day 5 and month 3 give
                        ' "5/3/" followed by the year. The same pickers are read again for each
                        ' ledger.
                        RequestXML = "<ENVELOPE>" & _
                                                "<HEADER>" & _
                                                "<VERSION>1</VERSION>" & _
                                                "<TALLYREQUEST>Export</TALLYREQUEST>" & _
                                                "<TYPE>Collection</TYPE>" & _
                                                "<ID>Vouchers of Party</ID>" & _
                                                "</HEADER>" & _
                                                "<BODY>" & _
                                                "<DESC>" & _
                                                "<STATICVARIABLES>" & _
                                                "<EXPLODEFLAG>Yes</EXPLODEFLAG>" & _
                                                "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & _
                                                "<SVFROMDATE TYPE=""Date"">""" & CStr(Dtp_StartDate_Ext.Value.Day) & "/" & CStr(Dtp_StartDate_Ext.Value.Month) & "/" & CStr(Dtp_StartDate_Ext.Value.Year) & """</SVFROMDATE>" & _
                                                "<SVTODATE TYPE=""Date"">""" & CStr(Dtp_EndDate_Ext.Value.Day) & "/" & CStr(Dtp_EndDate_Ext.Value.Month) & "/" & CStr(Dtp_EndDate_Ext.Value.Year) & """</SVTODATE>" & _
                                                "</STATICVARIABLES>" & _
                                                "<TDL>" & _
                                                "<TDLMESSAGE>" & _
                                                "<COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No"">" & _
                                                "<TYPE>VOUCHERS:LEDGER</TYPE>" & _
                                                "<CHILDOF>""" & Ledger & """</CHILDOF>" & _
                                                "<FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH>" & _
                                                "</COLLECTION>" & _
                                                "</TDLMESSAGE>" & _
                                                "</TDL>" & _
                                                "</DESC>" & _
                                                "</BODY>" & _
                                                "</ENVELOPE>"

                    End If

                    GSTXML = Nothing

                    ' Response_TallyRequest is called with no arguments after RequestXML has been
                    ' set, and its return value is the reply text handled below.
                    GSTXML = Response_TallyRequest()
                    Try
                        ' Only the first letter reference found, in the order of this chain,
                        ' decides the repair, so a name with two different listed letters gets
                        ' just one of them back. The chosen letter replaces every "?" and every
                        ' second placeholder character across the whole reply, not only inside the
                        ' ledger name. For example, the escaped name R&#244;le selects ô, so R?le
                        ' in the reply becomes Rôle, and a "?" in any narration also becomes ô.
                        If Ledger.Contains("&#194;") Then
                            Try
                                GSTXML = GSTXML.Replace("?", "Â")
                            Catch ex As Exception

                            End Try
                            Try
                                GSTXML = GSTXML.Replace("�", "Â")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#264;") Then
                            Try
                                GSTXML = GSTXML.Replace("?", "Ĉ")
                            Catch ex As Exception

                            End Try
                            Try
                                GSTXML = GSTXML.Replace("�", "Ĉ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#202;") Then
                            Try
                                GSTXML = GSTXML.Replace("?", "Ê")
                            Catch ex As Exception

                            End Try
                            Try
                                GSTXML = GSTXML.Replace("�", "Ê")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#284;") Then
                            Try
                                GSTXML = GSTXML.Replace("?", "Ĝ")
                            Catch ex As Exception

                            End Try
                            Try
                                GSTXML = GSTXML.Replace("�", "Ĝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#292;") Then
                            Try
                                GSTXML = GSTXML.Replace("?", "Ĥ")
                            Catch ex As Exception

                            End Try
                            Try
                                GSTXML = GSTXML.Replace("�", "Ĥ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#206;") Then
                            Try
                                GSTXML = GSTXML.Replace("?", "Î")
                            Catch ex As Exception

                            End Try
                            Try
                                GSTXML = GSTXML.Replace("�", "Î")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#308;") Then
                            Try
                                GSTXML = GSTXML.Replace("?", "Ĵ")
                            Catch ex As Exception

                            End Try
                            Try
                                GSTXML = GSTXML.Replace("�", "Ĵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#212;") Then
                            Try
                                GSTXML = GSTXML.Replace("?", "Ô")
                            Catch ex As Exception

                            End Try
                            Try
                                GSTXML = GSTXML.Replace("�", "Ô")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#348;") Then
                            Try
                                GSTXML = GSTXML.Replace("?", "Ŝ")
                            Catch ex As Exception

                            End Try
                            Try
                                GSTXML = GSTXML.Replace("�", "Ŝ")
                            Catch ex As Exception

                            End Try

                        ElseIf Ledger.Contains("&#219;") Then
                            Try
                                GSTXML = GSTXML.Replace("?", "Û")
                            Catch ex As Exception

                            End Try
                            Try
                                GSTXML = GSTXML.Replace("�", "Û")
                            Catch ex As Exception

                            End Try

                        ElseIf Ledger.Contains("&#372;") Then
                            Try
                                GSTXML = GSTXML.Replace("?", "Ŵ")
                            Catch ex As Exception

                            End Try
                            Try
                                GSTXML = GSTXML.Replace("�", "Ŵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#374;") Then
                            Try
                                GSTXML = GSTXML.Replace("?", "Ŷ")
                            Catch ex As Exception

                            End Try
                            Try
                                GSTXML = GSTXML.Replace("�", "Ŷ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#7824;") Then
                            Try
                                GSTXML = GSTXML.Replace("?", "Ẑ")
                            Catch ex As Exception

                            End Try
                            Try
                                GSTXML = GSTXML.Replace("�", "Ẑ")
                            Catch ex As Exception

                            End Try

                        ElseIf Ledger.Contains("&#226;") Then
                            Try
                                GSTXML = GSTXML.Replace("?", "â")
                            Catch ex As Exception

                            End Try
                            Try
                                GSTXML = GSTXML.Replace("�", "â")
                            Catch ex As Exception

                            End Try

                        ElseIf Ledger.Contains("&#265;") Then
                            Try
                                GSTXML = GSTXML.Replace("?", "ĉ")
                            Catch ex As Exception

                            End Try
                            Try
                                GSTXML = GSTXML.Replace("�", "ĉ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#234;") Then
                            Try
                                GSTXML = GSTXML.Replace("?", "ê")
                            Catch ex As Exception

                            End Try
                            Try
                                GSTXML = GSTXML.Replace("�", "ê")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#285;") Then
                            Try
                                GSTXML = GSTXML.Replace("?", "ĝ")
                            Catch ex As Exception

                            End Try
                            Try
                                GSTXML = GSTXML.Replace("�", "ĝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#293;") Then
                            Try
                                GSTXML = GSTXML.Replace("?", "ĥ")
                            Catch ex As Exception

                            End Try
                            Try
                                GSTXML = GSTXML.Replace("�", "ĥ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#238;") Then
                            Try
                                GSTXML = GSTXML.Replace("?", "î")
                            Catch ex As Exception

                            End Try
                            Try
                                GSTXML = GSTXML.Replace("�", "î")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#309;") Then
                            Try
                                GSTXML = GSTXML.Replace("?", "ĵ")
                            Catch ex As Exception

                            End Try
                            Try
                                GSTXML = GSTXML.Replace("�", "ĵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#244;") Then
                            Try
                                GSTXML = GSTXML.Replace("?", "ô")
                            Catch ex As Exception

                            End Try
                            Try
                                GSTXML = GSTXML.Replace("�", "ô")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#349;") Then
                            Try
                                GSTXML = GSTXML.Replace("?", "ŝ")
                            Catch ex As Exception

                            End Try
                            Try
                                GSTXML = GSTXML.Replace("�", "ŝ")
                            Catch ex As Exception

                            End Try

                        ElseIf Ledger.Contains("&#251;") Then
                            Try
                                GSTXML = GSTXML.Replace("?", "û")
                            Catch ex As Exception

                            End Try
                            Try
                                GSTXML = GSTXML.Replace("�", "û")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#373;") Then
                            Try
                                GSTXML = GSTXML.Replace("?", "ŵ")
                            Catch ex As Exception

                            End Try
                            Try
                                GSTXML = GSTXML.Replace("�", "ŵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#375;") Then
                            Try
                                GSTXML = GSTXML.Replace("?", "ŷ")
                            Catch ex As Exception

                            End Try
                            Try
                                GSTXML = GSTXML.Replace("�", "ŷ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#7825;") Then
                            Try
                                GSTXML = GSTXML.Replace("?", "ẑ")
                            Catch ex As Exception

                            End Try
                            Try
                                GSTXML = GSTXML.Replace("�", "ẑ")
                            Catch ex As Exception

                            End Try
                        Else
                            ' When the name holds none of the listed references, every "?" is
                            ' deleted from the reply, so a narration reading Paid? becomes Paid.
                            ' The second placeholder character is left as it is.
                            GSTXML = GSTXML.Replace("?", "")

                        End If

                    Catch ex As Exception

                    End Try

                    ' HttpReplace takes no arguments and returns nothing used here. An exception
                    ' from it is swallowed, so it cannot end the processing of this ledger.
                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try
                Catch ex As Exception
                    ' This path restores screen updating, shows the message and leaves the method.
                    ' Rows already added to the grid for earlier ledgers stay there and are not
                    ' written to any sheet.
                    EndProgressBar()
                    System.Windows.Forms.MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try
                Try
                    ' This call runs for every ledger that got past the request block, right after
                    ' the first call, and its errors are ignored as well.
                    HttpReplace()
                Catch ex As Exception

                End Try
                EndProgressBar()
                ' Ledger still holds the escaped form here, so a name with "&" shows as "&amp;" in
                ' the message.
                processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")

                ' In VB, comparing a String with Nothing is also true for "", so an empty reply
                ' stops here too. The run then moves on to the next ledger.
                If GSTXML = Nothing Then
                    EndProgressBar()
                    Continue For
                End If

                Try
                    Dim input As String = GSTXML
                    ' Encoded CR/LF and &quot; references are removed before parsing. Multi-line
                    ' narrations therefore come out on one line, and their quote marks are
                    ' dropped.
                    Dim pattern As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    ' A line break inside a narration therefore joins its lines with no space
                    ' between them. For example, Line one, a break, then Line two comes out as
                    ' Line oneLine two.
                    Dim result As String = pattern.Replace(input, "")
                    GSTXML = result
                Catch ex As Exception

                End Try

                Try

                    ' Character code 5 is a control character that XML 1.0 does not allow in text,
                    ' so it would make the load below fail. It becomes a space instead.
                    GSTXML = GSTXML.Replace(ChrW(5), " ")

                Catch ex As Exception

                End Try

                Try

                    Dim xmlDocument As XmlDocument = New XmlDocument()
                    Try
                        ' The reply is parsed straight from memory first. This is the normal path,
                        ' and no file is involved when it succeeds.
                        xmlDocument.Load(New StringReader(GSTXML))
                    Catch ex As Exception
                        ' When the reply does not parse in memory, it is passed to GetNewXMLFile
                        ' and the document is loaded from test_Db.XML under pfFolderPath instead.
                        ' If that load also fails, the handler around the voucher loop reports it
                        ' and skips this ledger's vouchers.
                        GetNewXMLFile(GSTXML)
                        xmlDocument.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                    End Try
                    ' The XPath is absolute, so it starts from the document root whichever node it
                    ' is called on. A reply without that path yields an empty list, and the ledger
                    ' adds no rows.
                    Dim nodes As XmlNodeList = xmlDocument.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")

                    For Each vchnode As XmlNode In nodes

                        ' These defaults are what the row gets for any field the voucher lacks:
                        ' empty text for date, type, number and party, and Nothing for narration
                        ' and the formatted date.
                        Dim Date_Ext As String = ""
                        Dim VoucherType_Ext As String = ""
                        Dim InstrumentNo_Ext As String = ""
                        Dim PartyName_Ext As String = ""
                        Dim Narration_Ext As String = Nothing
                        Dim Date_NewFormat As String = Nothing
                        Dim isOptional_Ext As String = "NO"
                        ' LedgerNameContainsGST and its count are form fields reset for each
                        ' voucher. They gather entry names from all three entry lists below, and
                        ' the GST test at the end of the voucher reads the joined names.
                        LedgerNameContainsGST = Nothing
                        LedgerNameContainsGST_Count = 0

                        ' All four reads share one Try. If DATE is missing, SelectSingleNode
                        ' returns Nothing and reading InnerText throws, so the type, number and
                        ' optional flag are skipped and keep their defaults. A missing
                        ' VOUCHERTYPENAME likewise leaves the number empty.
                        Try
                            Date_Ext = vchnode.SelectSingleNode("DATE").InnerText
                            VoucherType_Ext = vchnode.SelectSingleNode("VOUCHERTYPENAME").InnerText

                            Try
                                ' Continue For here moves to the next voucher, not the next
                                ' ledger, because the voucher loop is the innermost For. Such
                                ' vouchers add no row. The match is exact and case-sensitive, so
                                ' the type written in another case is kept.
                                If VoucherType_Ext = "Attendance" Then Continue For
                            Catch ex As Exception

                            End Try

                            ' An empty voucher number leaves column D blank, and the sheet filter
                            ' at the end deletes rows with a blank column D. Such vouchers
                            ' therefore never reach the output, even without a GST ledger.
                            InstrumentNo_Ext = vchnode.SelectSingleNode("VOUCHERNUMBER").InnerText

                            isOptional_Ext = vchnode.SelectSingleNode("ISOPTIONAL").InnerText
                            ' ISOPTIONAL is compared without regard to case, so YES, Yes and yes
                            ' all mark the voucher. Number 12 becomes (Optional) 12, which is
                            ' never blank, so an optional voucher survives the final filter unless
                            ' a GST entry blanks it.
                            If LCase(isOptional_Ext) = LCase("Yes") Then
                                InstrumentNo_Ext = "(Optional) " & InstrumentNo_Ext
                            End If

                        Catch ex As Exception

                        End Try

                        Try
                            ' PARTYNAME has its own Try, so a voucher without it keeps the date
                            ' and number read above and shows an empty party.
                            PartyName_Ext = vchnode.SelectSingleNode("PARTYNAME").InnerText
                        Catch ex As Exception

                        End Try

                        Try
                            ' A voucher with no NARRATION keeps Narration_Ext as Nothing, and its
                            ' narration cell is left empty.
                            Narration_Ext = vchnode.SelectSingleNode("NARRATION").InnerText
                            Narration_Ext = Narration_Ext.Replace("&#13;&#10;", "")

                        Catch ex As Exception

                        End Try

                        Try
                            If Date_Ext IsNot Nothing AndAlso Date_Ext <> "" Then
                                ' A missing DATE leaves Date_Ext "", and the test above skips it.
                                ' DATE is read as eight digits: characters 0 to 3
                                ' are the year, 4 and 5 the month, 6 and 7 the day, giving "dd
                                ' <month name> yyyy". Whether CDate succeeds or throws, the same
                                ' text ends up in Date_NewFormat. A DATE that is
                                ' shorter than 8 characters makes the Substring in the handler
                                ' throw again. That ends this ledger's voucher loop through the
                                ' outer handler, so its remaining vouchers are not listed.
                                Date_NewFormat = CDate(Date_Ext.Substring(6, 2) & "/" & Date_Ext.Substring(4, 2) & "/" & Date_Ext.Substring(0, 4))
                                Date_NewFormat = Date_Ext.Substring(6, 2) & " " & getMonthName(Date_Ext.Substring(4, 2)) & " " & Date_Ext.Substring(0, 4)
                            End If
                        Catch ex As Exception
                            Date_NewFormat = Date_Ext.Substring(6, 2) & " " & getMonthName(Date_Ext.Substring(4, 2)) & " " & Date_Ext.Substring(0, 4)
                        End Try

                        Try

                            DGV_DisplayExt.Refresh()
                            ' ColumnCount is set before each row is added, so the grid has eight
                            ' columns: 0 date, 1 entry ledger name, 2 voucher type, 3 voucher
                            ' number, 4 and 5 the two amount columns, 6 party and 7 narration.
                            ' Errors here are ignored and the row is still added.
                            DGV_DisplayExt.ColumnCount = 8

                        Catch ex As Exception

                        End Try
                        ' Rows.Add appends one row, and RowCount - 1 below addresses it. This
                        ' first row of the voucher gets the voucher fields now, and the first
                        ' entry's name and amount come from whichever entry loop runs first.
                        DGV_DisplayExt.Rows.Add()

                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = Date_NewFormat

                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VoucherType_Ext

                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = InstrumentNo_Ext
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(6).Value = PartyName_Ext
                        ' Only this first row of a voucher gets the narration. The extra rows
                        ' added for later entries leave column 7 empty.
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(7).Value = Narration_Ext

                        ' Entries are taken from three lists in turn: LEDGERENTRIES.LIST, then
                        ' ALLLEDGERENTRIES.LIST, then the accounting allocations under each
                        ' inventory entry. LedgerCount runs across all three, so only the very
                        ' first entry of the voucher reuses the row added above, and every later
                        ' entry adds a row. For example, two ALLLEDGERENTRIES and one allocation
                        ' give three rows, the first carrying the narration.
                        Dim LedgerEntryNodes As XmlNodeList = vchnode.SelectNodes("LEDGERENTRIES.LIST")
                        Dim LedgerCount As Integer = 0
                        For Each ledgernode As XmlNode In LedgerEntryNodes

                            If LedgerCount = 0 Then

                                Dim LedgerName As String = ""
                                Dim LedgerAmount As String = ""

                                Try
                                    ' If LEDGERNAME is missing, the name is not added to the GST
                                    ' list, and the amount is not read either because it comes
                                    ' later in the same Try. The row still gets an empty name and
                                    ' amount.
                                    LedgerName = ledgernode.SelectSingleNode("LEDGERNAME").InnerText
                                    ' Each name is followed by " , ", so Rent and Output IGST
                                    ' build "Rent , Output IGST , " for the GST test.
                                    LedgerNameContainsGST = LedgerNameContainsGST & LedgerName & " , "
                                    LedgerNameContainsGST_Count = LedgerNameContainsGST_Count + 1
                                    LedgerAmount = ledgernode.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try

                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerName

                                ' The sign decides the column. Text containing "-" goes to column
                                ' 4 with its minus signs removed; anything else, including an
                                ' empty amount, goes to column 5. For example, -1500.00 lands in
                                ' column 4 as 1500.00, and 1500.00 lands in column 5 unchanged.
                                If LedgerAmount.Contains("-") Then

                                    If LedgerAmount.Contains("=") Then
                                        ' With "=" present, only the text between the first and
                                        ' any second "=" is kept. Split returns at least two parts
                                        ' here because the text contains "=". The currency marker
                                        ' with its minus is then stripped, and other non-numeric
                                        ' characters are removed by the pass after the ledger
                                        ' loop.
                                        Dim values() As String = LedgerAmount.Split("="c)
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = values(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = LedgerAmount.Replace("-", "")
                                    End If

                                Else

                                    If LedgerAmount.Contains("=") Then
                                        Dim values() As String = LedgerAmount.Split("="c)
                                        ' This branch strips the currency marker with a space on
                                        ' each side rather than with a minus. Any spaces or
                                        ' symbols left over are removed by the numeric clean-up
                                        ' after the ledger loop.
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = values(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = LedgerAmount
                                    End If

                                End If

                            Else

                                Try
                                    ' For every entry after the first, a new row is appended and
                                    ' the voucher's date, type, number and party are copied onto
                                    ' it. Each entry row can then be filtered and blanked on its
                                    ' own.
                                    DGV_DisplayExt.Refresh()
                                    DGV_DisplayExt.ColumnCount = 8

                                Catch ex As Exception

                                End Try
                                DGV_DisplayExt.Rows.Add()
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = Date_NewFormat

                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VoucherType_Ext

                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = InstrumentNo_Ext
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(6).Value = PartyName_Ext

                                Dim LedgerName As String = ""
                                Dim LedgerAmount As String = ""

                                Try
                                    LedgerName = ledgernode.SelectSingleNode("LEDGERNAME").InnerText
                                    LedgerNameContainsGST = LedgerNameContainsGST & LedgerName & " , "
                                    LedgerNameContainsGST_Count = LedgerNameContainsGST_Count + 1
                                    LedgerAmount = ledgernode.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try

                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerName

                                If LedgerAmount.Contains("-") Then

                                    If LedgerAmount.Contains("=") Then
                                        Dim values() As String = LedgerAmount.Split("="c)
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = values(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = LedgerAmount.Replace("-", "")
                                    End If

                                Else

                                    If LedgerAmount.Contains("=") Then
                                        Dim values() As String = LedgerAmount.Split("="c)
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = values(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = LedgerAmount
                                    End If

                                End If

                            End If
                            ' LedgerCount is incremented after each entry whether or not its
                            ' fields were read, and the next list starts from this value rather
                            ' than from zero.
                            LedgerCount = LedgerCount + 1

                        Next

                        Try
                            ' This list and the inventory list each have an outer Try. An error
                            ' inside one stops only that list, and entries already written keep
                            ' their rows and counts.
                            Dim AllLedgerEntryNodes As XmlNodeList = vchnode.SelectNodes("ALLLEDGERENTRIES.LIST")

                            For Each ledgernode As XmlNode In AllLedgerEntryNodes

                                If LedgerCount = 0 Then

                                    Dim LedgerName As String = ""
                                    Dim LedgerAmount As String = ""

                                    Try
                                        LedgerName = ledgernode.SelectSingleNode("LEDGERNAME").InnerText
                                        LedgerNameContainsGST = LedgerNameContainsGST & LedgerName & " , "
                                        LedgerNameContainsGST_Count = LedgerNameContainsGST_Count + 1
                                        LedgerAmount = ledgernode.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try

                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerName

                                    If LedgerAmount.Contains("-") Then

                                        If LedgerAmount.Contains("=") Then
                                            Dim values() As String = LedgerAmount.Split("="c)
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = values(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = LedgerAmount.Replace("-", "")
                                        End If

                                    Else

                                        If LedgerAmount.Contains("=") Then
                                            Dim values() As String = LedgerAmount.Split("="c)
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = values(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = LedgerAmount
                                        End If

                                    End If

                                Else

                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 8

                                    Catch ex As Exception

                                    End Try
                                    DGV_DisplayExt.Rows.Add()
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = Date_NewFormat

                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VoucherType_Ext

                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = InstrumentNo_Ext
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(6).Value = PartyName_Ext

                                    Dim LedgerName As String = ""
                                    Dim LedgerAmount As String = ""

                                    Try
                                        LedgerName = ledgernode.SelectSingleNode("LEDGERNAME").InnerText
                                        LedgerNameContainsGST = LedgerNameContainsGST & LedgerName & " , "
                                        LedgerNameContainsGST_Count = LedgerNameContainsGST_Count + 1
                                        LedgerAmount = ledgernode.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try

                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerName

                                    If LedgerAmount.Contains("-") Then

                                        If LedgerAmount.Contains("=") Then
                                            Dim values() As String = LedgerAmount.Split("="c)
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = values(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = LedgerAmount.Replace("-", "")
                                        End If

                                    Else
                                        If LedgerAmount.Contains("=") Then
                                            Dim values() As String = LedgerAmount.Split("="c)
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = values(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = LedgerAmount
                                        End If

                                    End If

                                End If
                                LedgerCount = LedgerCount + 1

                            Next

                        Catch ex As Exception

                        End Try

                        Try

                            ' The path is relative to the voucher, so the allocations of every
                            ' inventory entry are taken in document order as one list.
                            Dim AllInventoryLedgerEntryNodes As XmlNodeList = vchnode.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")

                            For Each ledgernode As XmlNode In AllInventoryLedgerEntryNodes

                                ' This branch is taken only when the voucher had no entry in
                                ' either earlier list, and it fills the voucher's first row
                                ' instead of adding one. A voucher with no entries at all keeps
                                ' its single row with an empty name and amounts.
                                If LedgerCount = 0 Then

                                    Dim LedgerName As String = ""
                                    Dim LedgerAmount As String = ""

                                    Try
                                        LedgerName = ledgernode.SelectSingleNode("LEDGERNAME").InnerText
                                        LedgerNameContainsGST = LedgerNameContainsGST & LedgerName & " , "
                                        LedgerNameContainsGST_Count = LedgerNameContainsGST_Count + 1
                                        LedgerAmount = ledgernode.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try

                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerName

                                    If LedgerAmount.Contains("-") Then

                                        If LedgerAmount.Contains("=") Then
                                            Dim values() As String = LedgerAmount.Split("="c)
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = values(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = LedgerAmount.Replace("-", "")
                                        End If

                                    Else
                                        If LedgerAmount.Contains("=") Then
                                            Dim values() As String = LedgerAmount.Split("="c)
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = values(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = LedgerAmount
                                        End If

                                    End If

                                Else

                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 8

                                    Catch ex As Exception

                                    End Try
                                    DGV_DisplayExt.Rows.Add()
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = Date_NewFormat

                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VoucherType_Ext

                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = InstrumentNo_Ext
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(6).Value = PartyName_Ext

                                    Dim LedgerName As String = ""
                                    Dim LedgerAmount As String = ""

                                    Try
                                        LedgerName = ledgernode.SelectSingleNode("LEDGERNAME").InnerText
                                        LedgerNameContainsGST = LedgerNameContainsGST & LedgerName & " , "
                                        LedgerNameContainsGST_Count = LedgerNameContainsGST_Count + 1
                                        LedgerAmount = ledgernode.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try

                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerName

                                    If LedgerAmount.Contains("-") Then

                                        If LedgerAmount.Contains("=") Then
                                            Dim values() As String = LedgerAmount.Split("="c)
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = values(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = LedgerAmount.Replace("-", "")
                                        End If

                                    Else
                                        If LedgerAmount.Contains("=") Then
                                            Dim values() As String = LedgerAmount.Split("="c)
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = values(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = LedgerAmount
                                        End If

                                    End If

                                End If
                                LedgerCount = LedgerCount + 1

                            Next

                        Catch ex As Exception

                        End Try

                        Try
                            ' The test runs over the joined names of every ledger entry of the
                            ' voucher, so one GST ledger marks the whole voucher. Case is ignored,
                            ' so a name such as "Cgst Input" matches. It is a substring test, so
                            ' any name containing these letters counts. When no entry name was
                            ' read, the string is Nothing, ToUpper throws, and the empty handler
                            ' leaves the voucher unmarked.
                            If LedgerNameContainsGST.ToUpper().Contains("IGST") Or LedgerNameContainsGST.ToUpper().Contains("CGST") Or LedgerNameContainsGST.ToUpper().Contains("SGST") Then
                                ' The voucher's rows are the last ones added, so counting back
                                ' from the bottom reaches them. LedgerCount counts every entry,
                                ' named or not, and each entry has one row. For example, three
                                ' entries, one of them "Output IGST", blank column 3 of the last
                                ' three rows.
                                For YY As Integer = 1 To LedgerCount
                                    ' A blank grid column 3 becomes a blank column D on the sheet,
                                    ' which the AutoFilter at the end treats as a row to delete.
                                    ' This is how vouchers with a GST ledger drop out of the
                                    ' output.
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - YY).Cells(3).Value = ""
                                Next
                            End If
                        Catch ex As Exception

                        End Try

                    Next

                Catch ex As Exception
                    ' A failure while loading or walking this ledger's reply is reported, and the
                    ' loop moves on to the next ledger. Rows already added for this ledger stay in
                    ' the grid.
                    System.Windows.Forms.MessageBox.Show("Error in reading " & Ledger & " Transactions: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Try

            Next

            Try
                ' This pass runs once over every grid row after all ledgers are read, so the
                ' values from every ledger are cleaned the same way.
                For y As Integer = 0 To DGV_DisplayExt.Rows.Count - 1
                    If DGV_DisplayExt.Rows(y).Cells(4).Value IsNot Nothing Then
                        ' Column 4 loses its minus signs first. The character filter below would
                        ' drop them anyway, since only digits and "." pass it.
                        DGV_DisplayExt.Rows(y).Cells(4).Value = DGV_DisplayExt.Rows(y).Cells(4).Value.ToString().Replace("-", "")
                        Dim value As String = DGV_DisplayExt.Rows(y).Cells(4).Value
                        ' Comparing with Nothing is also true for "", so an empty cell skips the
                        ' filter and is written back unchanged.
                        If (value <> Nothing) Then
                            Dim nonNunericCharacters As String = value

                            ' The loop walks an unchanged copy while value shrinks, and each
                            ' Replace removes every copy of that character at once. For example, "
                            ' 1,500.00" becomes "1500.00"; when a removed character comes up again
                            ' in the copy, nothing changes.
                            For Each c As Char In nonNunericCharacters
                                Select Case c
                                    Case "."c, "0"c To "9"c
                                    Case Else
                                        value = value.Replace(c, String.Empty)
                                End Select
                            Next
                        End If
                        DGV_DisplayExt.Rows(y).Cells(4).Value = value
                    End If

                    If DGV_DisplayExt.Rows(y).Cells(5).Value IsNot Nothing Then
                        Dim value As String = DGV_DisplayExt.Rows(y).Cells(5).Value

                        If (value <> Nothing) Then
                            Dim nonNunericCharacters As String = value

                            For Each c As Char In nonNunericCharacters
                                Select Case c
                                    Case "."c, "0"c To "9"c
                                    Case Else
                                        value = value.Replace(c, String.Empty)
                                End Select
                            Next
                        End If
                        DGV_DisplayExt.Rows(y).Cells(5).Value = value
                    End If
                Next
            Catch ex As Exception

            End Try

            ' Only the grid's display alignment changes here. The sheet columns are aligned
            ' separately after the paste.
            DGV_DisplayExt.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_DisplayExt.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            GFName = "DayBook_Extract"
            ' An empty grid gets a sheet holding only No Records Found in bold. Exit Sub then
            ' skips every step after the outer Try, including the filter, the temporary file
            ' delete and the Sheet1 clean-up.
            If DGV_DisplayExt.RowCount = 0 Then
                EndProgressBar()
                ' The second argument of Worksheets.Add is After, so the new sheet goes right
                ' after the active sheet and becomes the active sheet. Every later ActiveSheet
                ' call then works on it.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name), , )
                Dim sheetName As String = "ExpVchWithoutGST"
                Try

                    ' ListOfSheetNames is given the base name, and its result is stored in the
                    ' shared SheetFileName field and used as the sheet name. If either step
                    ' throws, the sheet keeps the name Excel gave it.
                    SheetFileName = ListOfSheetNames(sheetName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName

                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.Font.Bold = True
                Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()

                Exit Sub
            End If
            ' The data sheet is added and named the same way as in the empty case, right after the
            ' currently active sheet.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name), , )
            Dim sheetName1 As String = "ExpVchWithoutGST"
            Try

                SheetFileName = ListOfSheetNames(sheetName1)
                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
            Catch ex As Exception

            End Try

            Try
                Delimiters()
            Catch ex As Exception

            End Try
            For J As Integer = 0 To DGV_DisplayExt.Columns.Count - 1
                ' Row 1 gets one header per grid column from the HeaderText values. Row 2 stays
                ' empty because the data is pasted from A3.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, J + 1) = DGV_DisplayExt.Columns(J).HeaderText.ToString
            Next

            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").entirerow.Font.Bold = True

            ' Without header text, the clipboard copy holds only data rows, with cells separated
            ' by tabs and rows by line breaks, so the paste fills one sheet cell per grid cell.
            DGV_DisplayExt.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText

            ' GetClipboardContent copies only selected cells, so the whole grid is selected first.
            DGV_DisplayExt.SelectAll()

            ' Add the selection to the clipboard. 
            Dim dataObj As String = TryCast(DGV_DisplayExt.GetClipboardContent().GetData(DataFormats.UnicodeText), String)

            ' This replaces whatever the user had on the clipboard.
            Clipboard.SetText(dataObj, TextDataFormat.UnicodeText)

            Globals.ThisAddIn.Application.ActiveSheet.Range("A3").Select()

            ' Grid row 0 lands in sheet row 3 and grid column 0 in column A, so column D holds
            ' grid column 3, the voucher number.
            Globals.ThisAddIn.Application.ActiveSheet.Paste()

            ' ReleaseObject1 receives the sheet object fetched here. The following lines fetch
            ' ActiveSheet again through Application rather than reuse that object.
            ReleaseObject1(Globals.ThisAddIn.Application.ActiveSheet)

            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            ' With row 2 selected, freezing panes keeps row 1, the headers, in view while
            ' scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).entirerow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            Dim iCol As Object
            ' UsedRange starts at column A because A1 holds a header, so iCol + 1 is the sheet
            ' column number. Any column that autofits wider than 80 is capped at 80 with wrapping
            ' on; for example, a width of 120 becomes 80 and the text wraps.
            For iCol = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, iCol + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, iCol + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, iCol + 1).select()
            Next
            Try

                ' Columns are aligned one by one: A date right, B ledger name and C voucher type
                ' left, D number and E and F amounts right, G party and H narration left. This
                ' overrides the left alignment set on the used range above.
                Globals.ThisAddIn.Application.Cells(1, 1).EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 2).EntireColumn.Select()

                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.Cells(1, 3).EntireColumn.Select()

                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 7).EntireColumn.Select()

                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.Cells(1, 8).EntireColumn.Select()

                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.Cells(1, 1).select()
            Catch ex As Exception

            End Try

            Try
                ' E and F hold grid columns 4 and 5, the two amount columns, and they get Excel's
                ' built-in Comma style.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"

            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            EndProgressBar()
            Try

                ' test_Db.XML is the file the parse fallback loads from. It is deleted only on
                ' this path, after the sheet is built, so the empty-grid path and the error exits
                ' leave it in place.
                If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then

                    System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")

                End If

            Catch ex As Exception

            End Try
            Call FreezeHeaderRow()

            ' Formating Column Name in Table of XL Sheet
            Try
                Call HormoniseColName()
            Catch ex As Exception

            End Try

        Catch ex As Exception
            ' Screen updating and alerts are restored only when an error reaches this handler.
            ' The method then stops, so the steps below do not run on whichever sheet is active.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            EndProgressBar()
            System.Windows.Forms.MessageBox.Show("Error in Extraction: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try

        Try
            ' The steps from here run only when the outer block ended normally, because both its
            ' error handler and the empty-grid branch leave with Exit Sub.
            EmpRow()
        Catch ex As Exception

        End Try

        Try
            ' Column H holds the narration. Its width is fixed at 50 with wrapping, so the cap of
            ' 80 set in the loop above does not apply to it.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("H:H").Select()

            ' Adjust it's properties.
            Globals.ThisAddIn.Application.Selection.ColumnWidth = 50
            With Globals.ThisAddIn.Application.Selection
                .WrapText = True
                .Orientation = 0
                .AddIndent = False
                .IndentLevel = 0
                .ShrinkToFit = False
                .ReadingOrder = Excel.Constants.xlContext
                .MergeCells = False
            End With

            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' AutoFilter with no arguments on A1 toggles the filter arrows for the table around
            ' A1, which the Field 4 criterion below then uses.
            Globals.ThisAddIn.Application.Selection.AutoFilter()

        Catch ex As Exception

        End Try

        Try
            ' UsedRange begins at row 1, so its row count equals the last used row number; for
            ' example, it is 42 when data fills rows 3 to 42.
            Dim lastRow As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & CStr(lastRow) & "").Select()

            ' Field 4 is column D, the voucher number, and the criterion "=" leaves only rows with
            ' a blank D visible. Deleting the selected rows while the filter is on removes those
            ' visible rows. Row 2, left empty above the pasted data, is removed along with every
            ' GST-marked or unnumbered voucher row.
            Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$H$" & CStr(lastRow) & "").AutoFilter(Field:=4, Criteria1:="=")
            Globals.ThisAddIn.Application.Selection.Delete(Shift:=XlDirection.xlUp)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' ShowAllData clears the criterion so the remaining rows are visible again. It throws
            ' when no filter is active, and the handler then skips the rest of this block.
            Globals.ThisAddIn.Application.ActiveSheet.ShowAllData()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

        Catch ex As Exception

        End Try

        Try
            CheckRecordsAvailableOrNot()

        Catch ex As Exception

        End Try

        EndProgressBar()

        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            ' Alerts are off, so Excel deletes an empty sheet named "Sheet1" without asking. If
            ' there is no such sheet, the handler ignores the error.
            If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.Sheets("Sheet1").UsedRange) = 0 Then
                Globals.ThisAddIn.Application.Sheets("Sheet1").Delete()
            End If
        Catch ex As Exception

        End Try

        ' The header row styling is applied once more to whatever sheet is active at the end,
        ' after the filter and delete steps.
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).entirerow.font.bold = True
    End Sub

End Class
