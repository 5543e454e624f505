' Fetches the voucher lines of each ledger named in Ary_SundryDebtorsLedgers as XML and writes
' them to a new Excel worksheet. For each name, the name is encoded into an export request left in
' the shared RequestXML field, and Response_TallyRequest returns the reply. The reply is repaired
' and cleaned as plain text, then parsed with XmlDocument. Six element lists are read from the
' parsed envelope and joined by position into rows of DGV_LedVch_Summary, which collects rows
' across all ledgers. After the loop the grid goes through the clipboard into a sheet named by
' ListOfSheetNames and is formatted, filtered, cleared of blank-type rows and sorted; an empty
' grid instead yields a sheet reading No Records Found.
Imports System.Drawing.Color
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel

Imports System
Imports System.Runtime.Serialization.Formatters.Binary
Imports Microsoft.Office.Tools.Excel.ExtensionMethods
Imports System.Data

Imports System.IO
Imports System.Management
Imports WINCER_PF
Imports System.Net.Http
Imports Newtonsoft.Json
Imports System.Text.RegularExpressions
Imports WINCER_Tab.CustomTabControl
Imports System.Xml
Partial Public Class Frm_LedgerScrutiny_3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes no arguments and returns nothing; it reads the ledger list, the two date pickers and
    ''' several form fields, and leaves its result in the grid and on a new active sheet. Ledger,
    ''' RequestXML and Validation are overwritten for each ledger, so after the loop they hold
    ''' values from the last ledger handled. Many steps act on Excel's active sheet or current
    ''' selection, so the order of sheet adds, deletes and selections below matters.
    ''' </summary>
    Private Sub SundryDebtorsWithJournal4LedgerOption()
        ' Redraws and prompts stay off while sheets are added, deleted and formatted; within this
        ' method ScreenUpdating is set back to True only in the no-response handler, before its
        ' message box.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        ' The data source is detached first because a DataGridView bound to a data source refuses
        ' Rows.Clear and Rows.Add; once unbound, rows can be added by hand in the loop.
        DGV_LedVch_Summary.DataSource = Nothing ' for clearing datagridview
        DGV_LedVch_Summary.Rows.Clear() '' To clear the DGV

        STartProgressBar()

        Dim response As String = Nothing
        ' RequestXML is shared state: it is cleared once here and replaced for every ledger just
        ' before the request is sent.
        RequestXML = Nothing
        ' One request and one parse per entry; entries are sent by their ToString text, so any
        ' element type works as long as that text is the ledger name.
        For Each obj In Ary_SundryDebtorsLedgers
            Ledger = obj.ToString

            ' The name goes into XML element text, where a bare "&" would make the request
            ' unparsable. Each check below runs in turn, so every listed character found is
            ' encoded.
            If Ledger.Contains("&") Then
                ' This replacement must run before the numeric references below are inserted;
                ' otherwise the & of a freshly added &#234; would itself become &amp;, giving
                ' &amp;#234;. Example: A&Bê becomes A&amp;Bê here and A&amp;B&#234; further down.
                Try
                    Ledger = Ledger.Replace("&", "&amp;")
                Catch ex As Exception

                End Try

            End If
            ' Double quotes are deleted rather than encoded, so a ledger whose name contains
            ' quotes is requested, and later shown in column B, under the shortened name.
            If Ledger.Contains("""") Then
                Try
                    Ledger = Ledger.Replace("""", "")
                Catch ex As Exception

                End Try

            End If
            ' From here each listed circumflex letter is written as a decimal character reference
            ' to its Unicode code point, upper-case forms first, then lower-case; for example, Â
            ' is U+00C2, which is decimal 194.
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
                ' The request asks for the Ledger Vouchers report of the encoded name over the
                ' picker range. The From and To dates are built as day/month/year with no zero
                ' padding, so day 5 of month 4 is sent as 5/4/ followed by the year. The request
                ' is left in RequestXML, and Response_TallyRequest is called with no arguments.
                RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Ledger Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><LEDGERNAME>" & Ledger & "</LEDGERNAME></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Ledger Vouchers"" ISMODIFY=""Yes""><ADD> SET:ExplodeVNum :""Yes""</ADD>" &
                                 "<ADD> SET: ExplodeFlag :""No""</ADD><ADD> SET: SVFROMDATE :""" & Dtp_StartDate_Ext.Value.Day & "/" & Dtp_StartDate_Ext.Value.Month & "/" & Dtp_StartDate_Ext.Value.Year & """</ADD><ADD> SET: SVTODATE :""" & Dtp_EndDate_Ext.Value.Day & "/" & Dtp_EndDate_Ext.Value.Month & "/" & Dtp_EndDate_Ext.Value.Year & """</ADD><ADD> SET:ExplodeNarrFlag :""No""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"

                response = Nothing
                ' If the call throws or returns Nothing, a later string operation on response
                ' fails. The outer Catch then shows the no-response message and skips this ledger.
                response = Response_TallyRequest() 'Response from Tally
                If Ledger.Contains("&#194;") Then
                    Try
                        response = response.Replace("?", "Â")
                    Catch ex As Exception

                    End Try
                    Try
                        response = response.Replace("�", "Â")
                    Catch ex As Exception

                    End Try

                ElseIf Ledger.Contains("&#264;") Then
                    Try
                        response = response.Replace("?", "Ĉ")
                    Catch ex As Exception

                    End Try
                    Try
                        response = response.Replace("�", "Ĉ")
                    Catch ex As Exception

                    End Try

                ElseIf Ledger.Contains("&#202;") Then
                    Try
                        response = response.Replace("?", "Ê")
                    Catch ex As Exception

                    End Try
                    Try
                        response = response.Replace("�", "Ê")
                    Catch ex As Exception

                    End Try

                ElseIf Ledger.Contains("&#284;") Then
                    Try
                        response = response.Replace("?", "Ĝ")
                    Catch ex As Exception

                    End Try
                    Try
                        response = response.Replace("�", "Ĝ")
                    Catch ex As Exception

                    End Try

                ElseIf Ledger.Contains("&#292;") Then
                    Try
                        response = response.Replace("?", "Ĥ")
                    Catch ex As Exception

                    End Try
                    Try
                        response = response.Replace("�", "Ĥ")
                    Catch ex As Exception

                    End Try

                ElseIf Ledger.Contains("&#206;") Then
                    Try
                        response = response.Replace("?", "Î")
                    Catch ex As Exception

                    End Try
                    Try
                        response = response.Replace("�", "Î")
                    Catch ex As Exception

                    End Try

                ElseIf Ledger.Contains("&#308;") Then
                    Try
                        response = response.Replace("?", "Ĵ")
                    Catch ex As Exception

                    End Try
                    Try
                        response = response.Replace("�", "Ĵ")
                    Catch ex As Exception

                    End Try

                ElseIf Ledger.Contains("&#212;") Then
                    Try
                        response = response.Replace("?", "Ô")
                    Catch ex As Exception

                    End Try
                    Try
                        response = response.Replace("�", "Ô")
                    Catch ex As Exception

                    End Try

                ElseIf Ledger.Contains("&#348;") Then
                    Try
                        response = response.Replace("?", "Ŝ")
                    Catch ex As Exception

                    End Try
                    Try
                        response = response.Replace("�", "Ŝ")
                    Catch ex As Exception

                    End Try

                ElseIf Ledger.Contains("&#219;") Then
                    Try
                        response = response.Replace("?", "Û")
                    Catch ex As Exception

                    End Try
                    Try
                        response = response.Replace("�", "Û")
                    Catch ex As Exception

                    End Try

                ElseIf Ledger.Contains("&#372;") Then
                    Try
                        response = response.Replace("?", "Ŵ")
                    Catch ex As Exception

                    End Try
                    Try
                        response = response.Replace("�", "Ŵ")
                    Catch ex As Exception

                    End Try

                ElseIf Ledger.Contains("&#374;") Then
                    Try
                        response = response.Replace("?", "Ŷ")
                    Catch ex As Exception

                    End Try
                    Try
                        response = response.Replace("�", "Ŷ")
                    Catch ex As Exception

                    End Try

                ElseIf Ledger.Contains("&#7824;") Then
                    Try
                        response = response.Replace("?", "Ẑ")
                    Catch ex As Exception

                    End Try
                    Try
                        response = response.Replace("�", "Ẑ")
                    Catch ex As Exception

                    End Try

                ElseIf Ledger.Contains("&#226;") Then
                    Try
                        response = response.Replace("?", "â")
                    Catch ex As Exception

                    End Try
                    Try
                        response = response.Replace("�", "â")
                    Catch ex As Exception

                    End Try

                ElseIf Ledger.Contains("&#265;") Then
                    Try
                        response = response.Replace("?", "ĉ")
                    Catch ex As Exception

                    End Try
                    Try
                        response = response.Replace("�", "ĉ")
                    Catch ex As Exception

                    End Try

                ElseIf Ledger.Contains("&#234;") Then
                    Try
                        response = response.Replace("?", "ê")
                    Catch ex As Exception

                    End Try
                    Try
                        response = response.Replace("�", "ê")
                    Catch ex As Exception

                    End Try

                ElseIf Ledger.Contains("&#285;") Then
                    Try
                        response = response.Replace("?", "ĝ")
                    Catch ex As Exception

                    End Try
                    Try
                        response = response.Replace("�", "ĝ")
                    Catch ex As Exception

                    End Try

                ElseIf Ledger.Contains("&#293;") Then
                    Try
                        response = response.Replace("?", "ĥ")
                    Catch ex As Exception

                    End Try
                    Try
                        response = response.Replace("�", "ĥ")
                    Catch ex As Exception

                    End Try

                ElseIf Ledger.Contains("&#238;") Then
                    Try
                        response = response.Replace("?", "î")
                    Catch ex As Exception

                    End Try
                    Try
                        response = response.Replace("�", "î")
                    Catch ex As Exception

                    End Try

                ElseIf Ledger.Contains("&#309;") Then
                    Try
                        response = response.Replace("?", "ĵ")
                    Catch ex As Exception

                    End Try
                    Try
                        response = response.Replace("�", "ĵ")
                    Catch ex As Exception

                    End Try

                ElseIf Ledger.Contains("&#244;") Then
                    Try
                        response = response.Replace("?", "ô")
                    Catch ex As Exception

                    End Try
                    Try
                        response = response.Replace("�", "ô")
                    Catch ex As Exception

                    End Try

                ElseIf Ledger.Contains("&#349;") Then
                    Try
                        response = response.Replace("?", "ŝ")
                    Catch ex As Exception

                    End Try
                    Try
                        response = response.Replace("�", "ŝ")
                    Catch ex As Exception

                    End Try

                ElseIf Ledger.Contains("&#251;") Then
                    Try
                        response = response.Replace("?", "û")
                    Catch ex As Exception

                    End Try
                    Try
                        response = response.Replace("�", "û")
                    Catch ex As Exception

                    End Try

                ElseIf Ledger.Contains("&#373;") Then
                    Try
                        response = response.Replace("?", "ŵ")
                    Catch ex As Exception

                    End Try
                    Try
                        response = response.Replace("�", "ŵ")
                    Catch ex As Exception

                    End Try

                ElseIf Ledger.Contains("&#375;") Then
                    Try
                        response = response.Replace("?", "ŷ")
                    Catch ex As Exception

                    End Try
                    Try
                        response = response.Replace("�", "ŷ")
                    Catch ex As Exception

                    End Try

                ElseIf Ledger.Contains("&#7825;") Then
                    Try
                        response = response.Replace("?", "ẑ")
                    Catch ex As Exception

                    End Try
                    Try
                        response = response.Replace("�", "ẑ")
                    Catch ex As Exception

                    End Try
                Else
                    response = response.Replace("?", "")
                End If

                ' A reply that holds an empty envelope pair counts as no data. Validation is set
                ' to Yes, and the loop moves to the next ledger without making a sheet or adding
                ' rows.
                If response.Contains("<ENVELOPE></ENVELOPE>") Then
                    Validation = "Yes"
                    Continue For
                End If

                ' Validation is shared state. It ends the loop holding the value of the last
                ' ledger that got this far, and it is tested again after the sheet is built.
                Validation = "No"

                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' After this message the loop skips this ledger and goes on to the next one.
                EndProgressBar()
                ' The progress bar is closed and redraw restored before the message box, so the
                ' message is not hidden behind a frozen window.
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("No response received from Tally", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                EndProgressBar()
                Continue For
            End Try

            Try
                HttpReplace()
            Catch ex As Exception

            End Try


            Dim XMLData As String = Nothing
            XMLData = RTxt_XML.Text
            ' Only the reply is carried forward from here; the text box value read just above is
            ' replaced at once.
            XMLData = response
            ' The reply is also put on the clipboard when it has text; that copy is wiped by
            ' Clipboard.Clear below, before the grid's own clipboard copy is made after the loop.
            If Not String.IsNullOrEmpty(XMLData) Then Clipboard.SetText(XMLData)
            Dim xlWorkBook As Object
            ' Worksheets.Add with only the After argument inserts a sheet right after the active
            ' one and makes the new sheet active. That new sheet is the ActiveSheet deleted a few
            ' steps below, so nothing in between may change which sheet is active.
            xlWorkBook = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

            Try

                Try
                    ' Line breaks become spaces so the tag patterns below match across what were
                    ' separate lines; the third pattern depends on that, since it expects spaces
                    ' between two tags.
                    XMLData = XMLData.Replace(vbCr, " ")
                Catch ex As Exception

                End Try
                Try
                    XMLData = XMLData.Replace(vbLf, " ")
                Catch ex As Exception

                End Try
                ' Empty date elements are dropped, so only entries that carry a date add to the
                ' date list. The number of date nodes sets how many grid rows are made for the
                ' ledger.
                If XMLData.Contains("<DSPVCHDATE></DSPVCHDATE>") Then
                    XMLData = XMLData.Replace("<DSPVCHDATE></DSPVCHDATE>", "")
                End If

                ' An empty VCHLEDNARREXPLOSION is added after every closing DSPVCHCRAMT tag. The
                ' next step takes it back out wherever a filled one already follows, so each
                ' credit amount is followed by exactly one such element.
                If XMLData.Contains("</DSPVCHCRAMT>") Then
                    XMLData = XMLData.Replace("</DSPVCHCRAMT>", "</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>")
                End If

                ' The match needs exactly six spaces between the added empty element and the
                ' existing one; any other gap keeps both elements in the text.
                If XMLData.Contains("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>") Then
                    XMLData = XMLData.Replace("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>", "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>")
                End If

            Catch ex As Exception

            End Try

            response = XMLData

            Try
                ' All double quotes are removed and the ends trimmed, so quote marks inside
                ' element text never reach the grid.
                response = response.Replace("""", "").Trim
            Catch ex As Exception

            End Try

            Try
                ' Clipboard.Clear throws when the clipboard cannot be opened, for example while
                ' another program holds it, so it is wrapped.
                Clipboard.Clear()
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' With DisplayAlerts off, Excel deletes the sheet without asking for confirmation.
                Globals.ThisAddIn.Application.ActiveSheet.Delete()
            Catch ex As Exception

            End Try

            EndProgressBar()

            ' Ledger still holds its encoded form here, so a name containing & is shown with
            ' &amp;.
            processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")

            ' In Visual Basic a string compares equal to Nothing when it is Nothing or empty, so
            ' an empty reply skips the clean-up and only closes the progress bar.
            If response = Nothing Then

                EndProgressBar()

            Else
                Try
                    Dim CurString As String = response
                    ' These are character references written as text in the reply: CR LF, LF, CR
                    ' and the quote. Removing them before parsing keeps line breaks and quote
                    ' marks out of the InnerText values. The CR LF pair is listed first, so it
                    ' goes as one match.
                    Dim sPattern As String = "&#13;&#10;|&#10;|&#13;|&quot;"
                    Dim rChrs As New Regex(sPattern, RegexOptions.Compiled)
                    Dim FinalString As String = rChrs.Replace(CurString, "")
                    response = FinalString
                Catch ex As Exception

                End Try

            End If

            'Loading the Response From the Tally into XML file-----------------------------------
            Try
                ' U+0005 is a control character that XML 1.0 does not allow, and XmlDocument.Load
                ' rejects a document containing it, so it becomes a space. If response is Nothing
                ' here, the Replace throws and the Catch lets the parse step handle it.
                response = response.Replace(ChrW(&H5), " ")
            Catch ex As Exception

            End Try

            Try

                Dim xmldoc As New XmlDocument()
                ' With no resolver set, the parser does not fetch external DTDs or entities that
                ' the reply may point to.
                xmldoc.XmlResolver = Nothing
                Try
                    ' Loading through a StringReader parses the already decoded string, so an
                    ' encoding declaration inside the reply does not change how its characters are
                    ' read.
                    xmldoc.Load(New StringReader(response))
                Catch ex As Exception
                    ' On a parse error the reply is passed to GetNewXMLFile, and the document is
                    ' loaded from test_Db.XML under pfFolderPath instead. If that load fails too,
                    ' the outer Catch closes the progress bar and this ledger adds no rows. The
                    ' file is deleted only at the end of the branch that exports rows.
                    GetNewXMLFile(response)
                    xmldoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try

                Try
                    response = response.Replace("&amp:", "&")
                Catch ex As Exception

                End Try

                ' The absolute path /ENVELOPE matches only a root element with that name, so this
                ' list holds one node or none; with none, the ledger adds no rows.
                Dim envelopeNodes As XmlNodeList = xmldoc.DocumentElement.SelectNodes("/ENVELOPE")
                Dim sk As String = Nothing
                ' Each list gathers one field from every matching element, and rows are later
                ' joined by position n, so the k-th date is paired with the k-th account, type,
                ' number and amounts.
                Dim DSPVCHDATE_AL_SundryDebtors As New ArrayList
                Dim sg As String = Nothing
                Dim DSPVCHLEDACCOUNT_AL_SundryDebtors As New ArrayList
                Dim sh As String = Nothing
                Dim DSPVCHTYPE_AL_SundryDebtors As New ArrayList
                Dim sz As String = Nothing
                Dim DSPEXPLVCHNUMBER_AL_SundryDebtors As New ArrayList

                Dim sib As String = Nothing
                Dim DSPVCHDRAMT_AL_SundryDebtors As New ArrayList
                Dim sid As String = Nothing
                Dim DSPVCHCRAMT_AL_SundryDebtors As New ArrayList


                For Each xmlnde As XmlNode In envelopeNodes
                    Dim DSPVCHDATE_C As Integer = Nothing

                    'To Get Date from Tally Response--------------------------------
                    Dim DSPVCHDATE = xmlnde.SelectNodes("DSPVCHDATE")
                    For Each item As XmlNode In DSPVCHDATE
                        Try
                            ' The date text is wrapped as CDate('text'). The wrapper travels
                            ' through the grid and the clipboard and is stripped from column A
                            ' after pasting, leaving the bare text; for example, text X is stored
                            ' as CDate('X').
                            sk = item.InnerText
                            sk = "CDate('" & sk & "')"
                            DSPVCHDATE_AL_SundryDebtors.Add(sk)
                        Catch ex As Exception

                        End Try
                    Next


                    'To Get LedgerName from Tally Response--------------------------------
                    Dim DSPVCHLEDACCOUNT = xmlnde.SelectNodes("DSPVCHLEDACCOUNT")
                    For Each item As XmlNode In DSPVCHLEDACCOUNT
                        Try
                            sg = item.InnerText
                            ' Account names are kept as given, even when blank, unlike the type
                            ' and number below.
                            DSPVCHLEDACCOUNT_AL_SundryDebtors.Add(sg)
                        Catch ex As Exception

                        End Try
                    Next

                    ' To Get Vouchertype from Tally Response--------------------------------
                    Dim DSPVCHTYPE = xmlnde.SelectNodes("DSPVCHTYPE")
                    For Each item As XmlNode In DSPVCHTYPE
                        Try
                            ' A blank voucher type is stored as -, so the row still has a value in
                            ' column D and survives the blank-row deletion at the end.
                            If item.InnerText <> "" Then
                                sh = item.InnerText
                            Else
                                sh = "-"
                            End If
                            DSPVCHTYPE_AL_SundryDebtors.Add(sh)
                        Catch ex As Exception

                        End Try
                    Next

                    ' To Get VCH NO from Tally Response--------------------------------
                    Dim DSPEXPLVCHNUMBER = xmlnde.SelectNodes("DSPEXPLVCHNUMBER")
                    For Each item As XmlNode In DSPEXPLVCHNUMBER
                        Try
                            If item.InnerText <> "" Then
                                sz = item.InnerText
                                ' The first six characters are cut off, then the last character of
                                ' the trimmed rest. Example: abcdef42x becomes 42x and then 42. A
                                ' text of six characters or fewer makes one of the Remove calls
                                ' throw, and the Catch adds nothing for that item.
                                sz = sz.Remove(0, 6)
                                sz = sz.Trim.Remove(sz.Trim.Length - 1)
                            Else
                                sz = "-"
                            End If
                            DSPEXPLVCHNUMBER_AL_SundryDebtors.Add(sz)
                        Catch ex As Exception

                        End Try
                    Next

                    'To Get DR Amt from Tally Response--------------------------------
                    Dim DSPVCHDRAMT = xmlnde.SelectNodes("DSPVCHDRAMT")
                    For Each item As XmlNode In DSPVCHDRAMT
                        Try
                            sib = item.InnerText
                            ' Every minus sign is removed, so a debit of -1500.00 is stored as
                            ' 1500.00; credit amounts below keep their sign.
                            sib = sib.Replace("-", "")
                            DSPVCHDRAMT_AL_SundryDebtors.Add(sib)
                        Catch ex As Exception

                        End Try
                    Next

                    ' To Get CR Amt from Tally Response--------------------------------
                    Dim DSPVCHCRAMT = xmlnde.SelectNodes("DSPVCHCRAMT")
                    For Each item As XmlNode In DSPVCHCRAMT
                        Try
                            sid = item.InnerText
                            DSPVCHCRAMT_AL_SundryDebtors.Add(sid)
                        Catch ex As Exception

                        End Try
                    Next

                    ' The row count comes from the date nodes of this envelope. Each cell is set
                    ' in its own Try, so when another list is shorter, its cell stays empty
                    ' instead of stopping the row.
                    For n As Integer = 0 To DSPVCHDATE.Count - 1
                        DGV_LedVch_Summary.Rows.Add()
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(0).Value = DSPVCHDATE_AL_SundryDebtors.Item(n) '1St Column
                        Catch ex As Exception

                        End Try

                        Try

                            ' Character references such as "&amp;" and "&#194;" are turned back for display.
                            Ledger = System.Net.WebUtility.HtmlDecode(Ledger)

                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(1).Value = Ledger '2nd Column
                        Catch ex As Exception

                        End Try

                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(2).Value = DSPVCHLEDACCOUNT_AL_SundryDebtors.Item(n)  '3rd Column
                        Catch ex As Exception

                        End Try

                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(3).Value = DSPVCHTYPE_AL_SundryDebtors.Item(n)  '4th Column
                        Catch ex As Exception

                        End Try

                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(4).Value = DSPEXPLVCHNUMBER_AL_SundryDebtors.Item(n) '5th Column
                        Catch ex As Exception

                        End Try

                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(5).Value = DSPVCHDRAMT_AL_SundryDebtors.Item(n) '6th Column
                        Catch ex As Exception

                        End Try

                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(6).Value = DSPVCHCRAMT_AL_SundryDebtors.Item(n) '7th Column
                        Catch ex As Exception

                        End Try

                    Next

                Next

            Catch ex As Exception
                ' A failure anywhere in parsing or row filling ends work on this ledger only; rows
                ' it already added stay in the grid.
                EndProgressBar()
            End Try

        Next

        GFName = "SundryDebtorsLedgers"

        ' An empty grid after all ledgers, whether from empty envelopes, failed parses or missing
        ' replies, yields one sheet reading No Records Found, and the method ends there.
        If DGV_LedVch_Summary.RowCount = 0 Then

            Try

                Dim xlWorkBook As Object
                xlWorkBook = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim XLWrkshtName As String = "SundryDebtorsLedgers"
                Try

                    ' The sheet takes the name ListOfSheetNames returns for the base name; if
                    ' Excel rejects that name, the error is ignored and the default name stays.
                    SheetFileName = ListOfSheetNames(XLWrkshtName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName

                Catch
                End Try
                ' A1:XFD1048576 spans the whole grid of a current-format worksheet. Selecting it
                ' makes the bold setting below apply to every cell, A1 included.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                Globals.ThisAddIn.Application.Selection.ClearContents()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "No Records Found"
                Globals.ThisAddIn.Application.Selection.Font.Bold = True
                Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' Exit Sub skips all formatting and clean-up below. If anything above throws,
                ' control instead falls through to FreezeHeaderRow and the column A replacements.
                Exit Sub

            Catch ex As Exception

            End Try

        Else
            ' When rows exist, Validation is reset to No, whatever the last ledger left in it.
            Validation = "No"
            Dim xlWorkBook As Object
            xlWorkBook = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim XLWrkshtName As String = "SundryDebtorsLedgers"
            Try

                SheetFileName = ListOfSheetNames(XLWrkshtName)
                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName

            Catch ex As Exception
            End Try
            Try

                Delimiters()

            Catch ex As Exception

            End Try
            Dim i As Integer = 0


            ' Row 1 receives the grid's column header texts, one per column, starting at column A.
            For i = 0 To DGV_LedVch_Summary.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = DGV_LedVch_Summary.Columns(i).HeaderText.ToString
            Next

            Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value

            ' DISPLAY BOLD FOR HEADER ROW
            With xlWorkSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True

                ' Headers are already written in row 1, so the copy leaves them out.
                ' GetClipboardContent then gives tab-separated cells and line-separated rows,
                ' which Excel splits into cells when pasting.
                DGV_LedVch_Summary.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText

                DGV_LedVch_Summary.SelectAll()

                ' get clipboard content
                Dim clipboardContent As String = TryCast(DGV_LedVch_Summary.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                ' The grid text replaces whatever is on the system clipboard, so the sheet's Paste
                ' below reads it.
                Clipboard.SetText(clipboardContent, TextDataFormat.UnicodeText)

                ' The target starts at A2, just below the headers. It ends at the column letter
                ' ConvertToLetter gives for the column count and at row RowCount + 1; for example,
                ' with 10 grid rows the last row is 11.
                .Range("A2:" & ConvertToLetter(DGV_LedVch_Summary.ColumnCount) & DGV_LedVch_Summary.RowCount + 1, misValue).Select()
                .Paste()
                Clipboard.Clear()
            End With

            releaseObject1(xlWorkSheet)

            ' TAB COLOR

            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft

            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft

            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            ' With row 2 selected, freezing panes keeps row 1 in view while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()


            ' FORMATTING COLUMN WISE
            Dim i1 As Object
            ' Any column that autofit made wider than 80 is capped at 80 with wrapping turned on,
            ' so long texts grow taller instead of wider.
            For i1 = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                With Globals.ThisAddIn.Application.ActiveSheet
                    .cells(1, i1 + 1).entirecolumn.select()
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        .cells(1, i1 + 1).entirecolumn.WrapText = True
                    End If
                    .cells(1, i1 + 1).select()
                End With
            Next

        End If

        FreezeHeaderRow()

        ' Both arms strip the CDate(' and ') wrapper from column A. The first arm does only that,
        ' inside a Try; the second also aligns, filters, styles, removes rows and sorts.
        If DGV_LedVch_Summary.RowCount = 0 Or Validation = "Yes" Then
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
                ' Partial-match replacement removes the marker text inside each cell, so
                ' CDate('X') becomes X. The two markers are removed one after the other, and any
                ' ') elsewhere in column A is removed as well.
                Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Catch ex As Exception
            End Try
        Else
            Globals.ThisAddIn.Application.DisplayAlerts = False

            Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
            Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

            Try
                HormoniseColName()
            Catch ex As Exception
            End Try

            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                ' AutoFilter started from A1 covers the contiguous block around it, which is the
                ' header row plus the pasted rows.
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception
            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            Try
                ' In the order the grid cells were filled, column A holds the dates, B and C the
                ' ledger and account names, D and E the voucher type and number, and F and G the
                ' debit and credit amounts; the alignments below follow that layout.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()

                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()

                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.Range("D2:F2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()

                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()

                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception
            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").EntireColumn.Select()
                ' Comma number style is applied to the two amount columns, F and G.
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception
            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()

                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception
            End Try
            Try
                ' SpecialCells throws when column D has no blank cell in the used range, and the
                ' Try absorbs that. Otherwise every row with an empty type cell is deleted, while
                ' types stored as - are kept.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("D").SpecialCells(XlCellType.xlCellTypeBlanks).EntireRow.Delete()
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()


            Catch ex As Exception
            End Try


            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' Sort keys are the date, then the voucher type, then the voucher number, each
                ' ascending, with row 1 kept as a header. The Sort object belongs to the sheet
                ' named by LedgerName1, while keys and range come from the active sheet through
                ' Application.Range. Any error is swallowed and leaves the sheet unsorted.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1). _
                    Sort.SortFields.Clear()
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1). _
                    Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("A2:A1048576"), SortOn _
                    :=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption _
                    :=Excel.XlSortDataOption.xlSortNormal)

                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1). _
                    Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("D2:D1048576"), SortOn _
                    :=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption _
                    :=Excel.XlSortDataOption.xlSortNormal)

                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1). _
                    Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("E2:E1048576"), SortOn _
                    :=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption _
                    :=Excel.XlSortDataOption.xlSortNormal)

                With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort
                    .SetRange(Globals.ThisAddIn.Application.Range("A1:XFD1048576"))
                    .Header = Excel.XlYesNoGuess.xlYes
                    .MatchCase = False
                    .Orientation = Excel.Constants.xlBoth
                    .SortMethod = Excel.XlSortMethod.xlPinYin
                    .Apply()
                End With
            Catch ex As Exception
            End Try

            Try
                ' The fallback file written during the parse step is removed here, only in the
                ' branch that exported rows.
                If System.IO.File.Exists(pfFolderPath + "\WINCER\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(pfFolderPath + "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try

        End If


    End Sub

End Class
