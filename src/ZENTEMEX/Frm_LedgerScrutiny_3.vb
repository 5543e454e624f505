' Gathers the journal vouchers of the sales ledgers for the picked period into an Excel sheet. For
' each name in Ary_SalesAccountLedgers, the one method escapes the name for XML, builds a Ledger
' Vouchers export request in the RequestXML field, calls Response_TallyRequest, then repairs and
' cleans the reply. It parses the reply into parallel lists, and matching entries become grid rows
' when the voucher type is Jrnl. Rows from every ledger pile up in DGV_LedVch_Summary, which is
' cleared only once at the start. After the loop the grid is copied through the clipboard onto a
' new named sheet that is aligned, filtered and sorted, or a No Records Found sheet is written
' instead. Form-level fields such as Ledger, Validation and SheetFileName carry state between
' these stages.
Imports T_CAAT
Imports System.Xml
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Interop
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.IO
Imports Microsoft.Win32
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.VisualBasic.FileIO
Imports System.Data.OleDb
Imports System.Runtime.InteropServices
Namespace Global.ZENTEMEX
Partial Public Class Frm_LedgerScrutiny_3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Asks Tally for the Ledger Vouchers report of each sales ledger between the two picked dates.
    ''' It keeps only journal vouchers in DGV_LedVch_Summary and writes them to a new formatted,
    ''' filtered and sorted sheet, or writes a "No Records Found" sheet.
    ''' </summary>
    Private Sub SalesTransactionsWithJournal4LedgerOption()
restart:
        ' Screen updating and alerts are switched off so that sheet adds and deletes run without
        ' redraws or confirmation prompts.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' DataSource is cleared before Rows.Clear because a DataGridView bound to a data source
        ' rejects both Rows.Clear and Rows.Add. From here on the grid is unbound and is filled row
        ' by row inside the ledger loop.
        DGV_LedVch_Summary.DataSource = Nothing
        DGV_LedVch_Summary.Rows.Clear()
        ' The progress display started here is ended after each ledger's reply is handled and
        ' again on the error paths, while processThread.Show puts up per-ledger text in between.
        StartProgressBar()
        ' Responsedata is a single local reused by every ledger in the loop, so each step below
        ' reads whatever the latest request and clean-up left in it.
        Dim Responsedata As String = Nothing
        ' RequestXML is a form-level field. It is rebuilt for each ledger inside the loop just
        ' before Response_TallyRequest is called.
        RequestXML = Nothing
        ' One Tally request is sent per ledger, and grid rows from all ledgers build up in the
        ' same grid.
        For Each LedgerItem In Ary_SalesAccountLedgers
            ' Ledger is a form-level field rather than a local. It holds the escaped name while
            ' the request is built and the reply repaired, appears in that escaped form in the
            ' progress text, and is decoded back only when grid rows are written.
            Ledger = LedgerItem.ToString
            ' Each check below runs in turn, so every listed character found is rewritten.
            If Ledger.Contains("&") Then
                Try
                    Ledger = Ledger.Replace("&", "&amp;")
                Catch exp As Exception

                End Try
            End If
            ' A name made only of plain letters, digits and spaces passes through every check here
            ' unchanged and is sent exactly as stored.
            If Ledger.Contains("""") Then
                Try
                    ' Double quotes are removed from the name rather than escaped.
                    Ledger = Ledger.Replace("""", "")
                Catch exp As Exception
                End Try
            End If
            ' Each letter check is a Contains test followed by a Replace of every occurrence, so a
            ' name holding the same letter twice gets two references.
            If Ledger.Contains("Â") Then
                ' Accented letters are sent as decimal numeric character references. For example,
                ' "Â" is code point 194, so it goes as "&#194;".
                Try
                    Ledger = Ledger.Replace("Â", "&#194;")
                Catch exp As Exception
                End Try
            End If
            ' The capitals are handled in the order Â, Ĉ, Ê, Ĝ, Ĥ, Î, Ĵ, Ô, Ŝ, Û, Ŵ, Ŷ, Ẑ, and the
            ' small letters follow below in the same order. The reply repair further down tests
            ' their references in this same order.
            If Ledger.Contains("Ĉ") Then
                Try
                    Ledger = Ledger.Replace("Ĉ", "&#264;")
                Catch exp As Exception
                End Try
            End If
            If Ledger.Contains("Ê") Then
                Try
                    Ledger = Ledger.Replace("Ê", "&#202;")
                Catch exp As Exception
                End Try
            End If
            If Ledger.Contains("Ĝ") Then
                Try
                    Ledger = Ledger.Replace("Ĝ", "&#284;")
                Catch exp As Exception
                End Try
            End If
            If Ledger.Contains("Ĥ") Then
                Try
                    Ledger = Ledger.Replace("Ĥ", "&#292;")
                Catch exp As Exception
                End Try
            End If
            If Ledger.Contains("Î") Then
                Try
                    Ledger = Ledger.Replace("Î", "&#206;")
                Catch exp As Exception
                End Try
            End If
            If Ledger.Contains("Ĵ") Then
                Try
                    Ledger = Ledger.Replace("Ĵ", "&#308;")
                Catch exp As Exception
                End Try
            End If
            If Ledger.Contains("Ô") Then
                Try
                    Ledger = Ledger.Replace("Ô", "&#212;")
                Catch exp As Exception
                End Try
            End If
            If Ledger.Contains("Ŝ") Then
                Try
                    Ledger = Ledger.Replace("Ŝ", "&#348;")
                Catch exp As Exception
                End Try
            End If
            If Ledger.Contains("Û") Then
                Try
                    Ledger = Ledger.Replace("Û", "&#219;")
                Catch exp As Exception
                End Try
            End If
            If Ledger.Contains("Ŵ") Then
                Try
                    Ledger = Ledger.Replace("Ŵ", "&#372;")
                Catch exp As Exception
                End Try
            End If
            If Ledger.Contains("Ŷ") Then
                Try
                    Ledger = Ledger.Replace("Ŷ", "&#374;")
                Catch exp As Exception
                End Try
            End If
            ' Ẑ has code point 7824, far above the other letters here, so its reference carries
            ' four digits instead of three.
            If Ledger.Contains("Ẑ") Then
                Try
                    Ledger = Ledger.Replace("Ẑ", "&#7824;")
                Catch exp As Exception
                End Try
            End If
            ' Small letters use their own code points, and these do not follow a single rule from
            ' their capitals. For â the point is 194 + 32 = 226, while for ĉ it is 264 + 1 = 265,
            ' so each reference has to be written out on its own.
            If Ledger.Contains("â") Then
                Try
                    Ledger = Ledger.Replace("â", "&#226;")
                Catch exp As Exception
                End Try
            End If
            If Ledger.Contains("ĉ") Then
                Try
                    Ledger = Ledger.Replace("ĉ", "&#265;")
                Catch exp As Exception
                End Try
            End If
            If Ledger.Contains("ê") Then
                Try
                    Ledger = Ledger.Replace("ê", "&#234;")
                Catch exp As Exception
                End Try
            End If
            If Ledger.Contains("ĝ") Then
                Try
                    Ledger = Ledger.Replace("ĝ", "&#285;")
                Catch exp As Exception
                End Try
            End If
            If Ledger.Contains("ĥ") Then
                Try
                    Ledger = Ledger.Replace("ĥ", "&#293;")
                Catch exp As Exception
                End Try
            End If
            If Ledger.Contains("î") Then
                Try
                    Ledger = Ledger.Replace("î", "&#238;")
                Catch exp As Exception
                End Try
            End If
            If Ledger.Contains("ĵ") Then
                Try
                    Ledger = Ledger.Replace("ĵ", "&#309;")
                Catch exp As Exception
                End Try

            End If
            If Ledger.Contains("ô") Then
                Try
                    Ledger = Ledger.Replace("ô", "&#244;")
                Catch exp As Exception
                End Try
            End If
            If Ledger.Contains("ŝ") Then
                Try
                    Ledger = Ledger.Replace("ŝ", "&#349;")
                Catch exp As Exception
                End Try
            End If
            If Ledger.Contains("û") Then
                Try
                    Ledger = Ledger.Replace("û", "&#251;")
                Catch exp As Exception
                End Try

            End If
            If Ledger.Contains("ŵ") Then
                Try
                    Ledger = Ledger.Replace("ŵ", "&#373;")
                Catch exp As Exception
                End Try

            End If
            If Ledger.Contains("ŷ") Then
                Try
                    Ledger = Ledger.Replace("ŷ", "&#375;")
                Catch exp As Exception
                End Try

            End If
            If Ledger.Contains("ẑ") Then
                Try
                    Ledger = Ledger.Replace("ẑ", "&#7825;")
                Catch exp As Exception
                End Try
            Else
                Ledger = Ledger
            End If

            ' The envelope asks for an XML export of the Ledger Vouchers report for the ledger in
            ' LEDGERNAME. Its TDL block modifies that report by setting ExplodeVNum to Yes,
            ' ExplodeFlag and ExplodeNarrFlag to No, and SVFROMDATE and SVTODATE to the picked
            ' dates. The name is spliced into the XML text as it stands, which is why the escaping
            ' above has to run first: a bare & would make the envelope malformed.
            Try
                ' Dates are sent as day/month/year without zero padding. For example, 5 April 2023
                ' goes as "5/4/2023".
                RequestXML = "<ENVELOPE>" & _
                                    "<HEADER>" & _
                                        "<VERSION>1</VERSION>" & _
                                        "<TALLYREQUEST>Export</TALLYREQUEST>" & _
                                        "<TYPE>Data</TYPE>" & _
                                         "<ID>Ledger Vouchers</ID>" & _
                                    "</HEADER>" & _
                                    "<BODY>" & _
                                        "<DESC>" & _
                                            "<STATICVARIABLES>" & _
                                                "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & _
                                                "<LEDGERNAME>" & Ledger & "</LEDGERNAME>" & _
                                            "</STATICVARIABLES>" & _
                                            "<TDL>" & _
                                                "<TDLMESSAGE>" & _
                                                    "<REPORT NAME=""Ledger Vouchers"" ISMODIFY=""Yes"">" & _
                                                    "<ADD> SET:ExplodeVNum :""Yes""</ADD>" & _
                                                    "<ADD> SET: ExplodeFlag :""No""</ADD>" & _
                                        "<ADD> SET: SVFROMDATE :""" & Dtp_StartDate_Ext.Value.Day & "/" & Dtp_StartDate_Ext.Value.Month & "/" & Dtp_StartDate_Ext.Value.Year & """</ADD>" & _
                                        "<ADD> SET: SVTODATE :""" & Dtp_EndDate_Ext.Value.Day & "/" & Dtp_EndDate_Ext.Value.Month & "/" & Dtp_EndDate_Ext.Value.Year & """</ADD>" & _
                                                    "<ADD> SET:ExplodeNarrFlag :""No""</ADD>" & _
                                                "</REPORT>" & _
                                            "</TDLMESSAGE>" & _
                                        "</TDL>" & _
                                        "</DESC>" & _
                                    "</BODY>" & _
                                "</ENVELOPE>"
                ' Resetting to Nothing first means that if Response_TallyRequest throws, the steps
                ' after NextLedger see Nothing rather than the previous ledger's reply.
                Responsedata = Nothing
                ' The call takes no arguments and is made right after RequestXML has been assigned
                ' for this ledger.
                Responsedata = Response_TallyRequest()
                ' The response is repaired by whichever letter reference the escaped ledger name
                ' carries. Every "?" and every U+FFFD replacement character anywhere in the
                ' response becomes that letter, not just those inside the ledger name, so a real
                ' "?" in a narration or account also changes.
                If Ledger.Contains("&#194;") Then
                    Try
                        Responsedata = Responsedata.Replace("?", "Â")
                    Catch exp As Exception
                    End Try

                    Try
                        Responsedata = Responsedata.Replace("�", "Â")
                    Catch exp As Exception
                    End Try

                ElseIf Ledger.Contains("&#264;") Then
                    Try
                        Responsedata = Responsedata.Replace("?", "Ĉ")
                    Catch exp As Exception
                    End Try

                    Try
                        Responsedata = Responsedata.Replace("�", "Ĉ")
                    Catch exp As Exception
                    End Try

                ElseIf Ledger.Contains("&#202;") Then
                    Try
                        Responsedata = Responsedata.Replace("?", "Ê")
                    Catch exp As Exception
                    End Try

                    Try
                        Responsedata = Responsedata.Replace("�", "Ê")
                    Catch exp As Exception
                    End Try

                ElseIf Ledger.Contains("&#284;") Then
                    Try
                        Responsedata = Responsedata.Replace("?", "Ĝ")
                    Catch exp As Exception
                    End Try

                    Try
                        Responsedata = Responsedata.Replace("�", "Ĝ")
                    Catch exp As Exception
                    End Try

                ElseIf Ledger.Contains("&#292;") Then
                    Try
                        Responsedata = Responsedata.Replace("?", "Ĥ")
                    Catch exp As Exception
                    End Try

                    Try
                        Responsedata = Responsedata.Replace("�", "Ĥ")
                    Catch exp As Exception
                    End Try

                ElseIf Ledger.Contains("&#206;") Then
                    Try
                        Responsedata = Responsedata.Replace("?", "Î")
                    Catch exp As Exception
                    End Try

                    Try
                        Responsedata = Responsedata.Replace("�", "Î")
                    Catch exp As Exception
                    End Try

                ElseIf Ledger.Contains("&#308;") Then
                    Try
                        Responsedata = Responsedata.Replace("?", "Ĵ")
                    Catch exp As Exception
                    End Try

                    Try
                        Responsedata = Responsedata.Replace("�", "Ĵ")
                    Catch exp As Exception
                    End Try

                ElseIf Ledger.Contains("&#212;") Then
                    Try
                        Responsedata = Responsedata.Replace("?", "Ô")
                    Catch exp As Exception
                    End Try

                    Try
                        Responsedata = Responsedata.Replace("�", "Ô")
                    Catch exp As Exception
                    End Try

                ElseIf Ledger.Contains("&#348;") Then
                    Try
                        Responsedata = Responsedata.Replace("?", "Ŝ")
                    Catch exp As Exception
                    End Try

                    Try
                        Responsedata = Responsedata.Replace("�", "Ŝ")
                    Catch exp As Exception
                    End Try

                ElseIf Ledger.Contains("&#219;") Then

                    Try
                        Responsedata = Responsedata.Replace("?", "Û")
                    Catch exp As Exception
                    End Try

                    Try
                        Responsedata = Responsedata.Replace("�", "Û")
                    Catch exp As Exception
                    End Try

                ElseIf Ledger.Contains("&#372;") Then
                    Try
                        Responsedata = Responsedata.Replace("?", "Ŵ")
                    Catch exp As Exception
                    End Try

                    Try
                        Responsedata = Responsedata.Replace("�", "Ŵ")
                    Catch exp As Exception
                    End Try

                ElseIf Ledger.Contains("&#374;") Then
                    Try
                        Responsedata = Responsedata.Replace("?", "Ŷ")
                    Catch exp As Exception
                    End Try

                    Try
                        Responsedata = Responsedata.Replace("�", "Ŷ")
                    Catch exp As Exception
                    End Try

                ElseIf Ledger.Contains("&#7824;") Then
                    Try
                        Responsedata = Responsedata.Replace("?", "Ẑ")
                    Catch exp As Exception
                    End Try

                    Try
                        Responsedata = Responsedata.Replace("�", "Ẑ")
                    Catch exp As Exception
                    End Try

                ElseIf Ledger.Contains("&#226;") Then
                    Try
                        Responsedata = Responsedata.Replace("?", "â")
                    Catch exp As Exception
                    End Try

                    Try
                        Responsedata = Responsedata.Replace("�", "â")
                    Catch exp As Exception
                    End Try

                ElseIf Ledger.Contains("&#265;") Then
                    Try
                        Responsedata = Responsedata.Replace("?", "ĉ")
                    Catch exp As Exception
                    End Try

                    Try
                        Responsedata = Responsedata.Replace("�", "ĉ")
                    Catch exp As Exception
                    End Try

                ElseIf Ledger.Contains("&#234;") Then
                    Try
                        Responsedata = Responsedata.Replace("?", "ê")
                    Catch exp As Exception
                    End Try

                    Try
                        Responsedata = Responsedata.Replace("�", "ê")
                    Catch exp As Exception
                    End Try

                ElseIf Ledger.Contains("&#285;") Then
                    Try
                        Responsedata = Responsedata.Replace("?", "ĝ")
                    Catch exp As Exception
                    End Try

                    Try
                        Responsedata = Responsedata.Replace("�", "ĝ")
                    Catch exp As Exception
                    End Try

                ElseIf Ledger.Contains("&#293;") Then
                    Try
                        Responsedata = Responsedata.Replace("?", "ĥ")
                    Catch exp As Exception
                    End Try

                    Try
                        Responsedata = Responsedata.Replace("�", "ĥ")
                    Catch exp As Exception
                    End Try
                ElseIf Ledger.Contains("&#238;") Then
                    Try
                        Responsedata = Responsedata.Replace("?", "î")
                    Catch exp As Exception
                    End Try

                    Try
                        Responsedata = Responsedata.Replace("�", "î")
                    Catch exp As Exception
                    End Try
                ElseIf Ledger.Contains("&#309;") Then
                    Try
                        Responsedata = Responsedata.Replace("?", "ĵ")
                    Catch exp As Exception
                    End Try

                    Try
                        Responsedata = Responsedata.Replace("�", "ĵ")
                    Catch exp As Exception
                    End Try

                ElseIf Ledger.Contains("&#244;") Then
                    Try
                        Responsedata = Responsedata.Replace("?", "ô")
                    Catch exp As Exception
                    End Try

                    Try
                        Responsedata = Responsedata.Replace("�", "ô")
                    Catch exp As Exception
                    End Try

                ElseIf Ledger.Contains("&#349;") Then
                    Try
                        Responsedata = Responsedata.Replace("?", "ŝ")
                    Catch exp As Exception
                    End Try

                    Try
                        Responsedata = Responsedata.Replace("�", "ŝ")
                    Catch exp As Exception
                    End Try

                ElseIf Ledger.Contains("&#251;") Then
                    Try
                        Responsedata = Responsedata.Replace("?", "û")
                    Catch exp As Exception
                    End Try

                    Try
                        Responsedata = Responsedata.Replace("�", "û")
                    Catch exp As Exception
                    End Try

                ElseIf Ledger.Contains("&#373;") Then
                    Try
                        Responsedata = Responsedata.Replace("?", "ŵ")
                    Catch exp As Exception
                    End Try

                    Try
                        Responsedata = Responsedata.Replace("�", "ŵ")
                    Catch exp As Exception
                    End Try

                ElseIf Ledger.Contains("&#375;") Then
                    Try
                        Responsedata = Responsedata.Replace("?", "ŷ")
                    Catch exp As Exception
                    End Try

                    Try
                        Responsedata = Responsedata.Replace("�", "ŷ")
                    Catch exp As Exception
                    End Try

                ElseIf Ledger.Contains("&#7825;") Then
                    Try
                        Responsedata = Responsedata.Replace("?", "ẑ")
                    Catch exp As Exception
                    End Try

                    Try
                        Responsedata = Responsedata.Replace("�", "ẑ")
                    Catch exp As Exception
                    End Try
                Else
                    ' When no accented letter was escaped, every "?" in the response is deleted
                    ' rather than replaced.
                    Responsedata = Responsedata.Replace("?", "")
                End If

                ' An empty envelope means Tally has no vouchers for this ledger. Validation
                ' records that, and Continue For moves to the next ledger without adding a scratch
                ' sheet or touching the grid.
                If Responsedata.Contains("<ENVELOPE></ENVELOPE>") Then
                    ' Validation is a form-level field that each ledger overwrites. It is read
                    ' again after the loop, but the filled-grid branch sets it back to No before
                    ' that read.
                    Validation = "Yes"
                    Continue For
                Else
                    Validation = "No"
                    Try
                        ' HttpReplace is called here and again right after NextLedger, so a
                        ' non-empty reply passes through it twice. Any exception it raises is
                        ' ignored in both places.
                        HttpReplace()
                    Catch exp As Exception
                    End Try
                End If
                ' Jumps over the Catch. On an exception the message is shown and control also
                ' falls through to NextLedger, so parsing still runs on whatever Responsedata
                ' holds, possibly Nothing.
                GoTo NextLedger
            Catch exp As Exception
                EndProgressBar()
                ' Screen updating stays on for the rest of the run from here on, since it is
                ' switched off only once, before the loop.
                Globals.ThisAddIn.Application.ScreenUpdating = True
                ' The loop goes on to the next ledger after this message.
                MessageBox.Show("No response received from Tally", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                EndProgressBar()
            End Try
' NextLedger is reached after a non-empty reply and also after the Catch above. Only an empty
' envelope bypasses it, through Continue For.
NextLedger:

            Try
                HttpReplace()
            Catch exp As Exception
            End Try

            Dim strCSV As String
            strCSV = Nothing
            strCSV = RTxt_XML.Text
            ' strCSV is the working copy for the text clean-up. The value read from RTxt_XML is
            ' replaced at once by the reply, and the result goes back into Responsedata after the
            ' tag rewrites.
            strCSV = Responsedata

            ' Clipboard.SetText throws on an empty or Nothing string, so it is called only when
            ' there is text.
            If Not String.IsNullOrEmpty(strCSV) Then
                Clipboard.SetText(strCSV)
            End If

            Dim objSheetCsv As Object
            ' Worksheets.Add with only the After argument places a new sheet right after the
            ' current one and makes it active. It is the sheet removed by ActiveSheet.Delete
            ' further down, so the add and the delete must stay paired; otherwise a different
            ' sheet would be active and deleted.
            objSheetCsv = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

            Try
                Try
                    ' CR and LF both become spaces, so the reply ends up on one line and tags that
                    ' were split across lines are separated only by spaces. The exact-spacing
                    ' pattern a few lines down depends on that.
                    strCSV = strCSV.Replace(Microsoft.VisualBasic.vbCr, " ")
                Catch exp As Exception
                End Try
                Try
                    strCSV = strCSV.Replace(Microsoft.VisualBasic.vbLf, " ")
                Catch exp As Exception
                End Try
                ' Empty date elements are dropped because the count of DSPVCHDATE nodes later
                ' decides how many vouchers are read. An empty one left in place would shift every
                ' date against the other lists.
                If strCSV.Contains("<DSPVCHDATE></DSPVCHDATE>") Then
                    strCSV = strCSV.Replace("<DSPVCHDATE></DSPVCHDATE>", "")
                End If
                ' Together with the next step, this leaves each DSPVCHCRAMT followed by one
                ' VCHLEDNARREXPLOSION element. An empty pair is added after every credit amount,
                ' and where a real narration element already followed, the added empty pair is
                ' taken out again. For example, "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>" first
                ' gains the empty pair and then loses it.
                If strCSV.Contains("</DSPVCHCRAMT>") Then
                    strCSV = strCSV.Replace("</DSPVCHCRAMT>", "</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>")
                End If
                If strCSV.Contains("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>") Then
                    strCSV = strCSV.Replace("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>", "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>")
                End If
            Catch exp As Exception
            End Try
            Responsedata = strCSV
            Try
                ' All double quotes are removed from the response before it is parsed.
                Responsedata = Responsedata.Replace("""", "").Trim()
            Catch exp As Exception
            End Try

            Try
                Clipboard.Clear()
            Catch exp As Exception
            End Try

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' The sheet deleted here is the scratch sheet added above, which is still active.
                ' Alerts are switched off again so the delete shows no confirmation.
                Globals.ThisAddIn.Application.ActiveSheet.Delete()
            Catch exp As Exception
            End Try

            EndProgressBar()
            ' The name shown is still the escaped one. For example, a ledger called "A & B"
            ' appears here as "A &amp; B".
            WINCER_PF.processThread.Show("Extracting " + Ledger + " Transactions...Please wait...")

            ' In VB, comparing a String with Nothing is also True for "", so an empty response
            ' skips the regex clean-up.
            If Responsedata = Nothing Then
                EndProgressBar()
            Else
                Try
                    Dim sText As String = Responsedata
                    ' Removes encoded CR, LF and CRLF, and the &quot; entity, before parsing.
                    Dim regex As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)

                    Dim sCleansed As String = regex.Replace(sText, "")
                    Responsedata = sCleansed
                Catch exp As Exception
                End Try
            End If

            Try
                ' Chr(5) is a control character that XML 1.0 does not allow, so Load would reject
                ' the text.
                Responsedata = Responsedata.Replace(Chr(5), " ")
            Catch exp As Exception
            End Try
            Try
                ' An XmlDocument rejects the whole text if any element is unbalanced or any
                ' character is not allowed. The clean-up steps above run first for that reason.
                Dim oXMLDoc As New XmlDocument()
                Try
                    oXMLDoc.Load(New StringReader(Responsedata))
                Catch exp As Exception
                    ' When the text cannot be parsed, GetNewXMLFile is given that text and the
                    ' document is then loaded from test_Db.XML under pfFolderPath. An exception
                    ' from this second Load goes to the outer Catch, which ends parsing for this
                    ' ledger.
                    GetNewXMLFile(Responsedata)
                    oXMLDoc.Load(pfFolderPath & "\WINCER\ZENTEMEX\test_Db.XML")
                End Try

                Try
                    Responsedata = Responsedata.Replace("&amp:", "&")
                Catch exp As Exception
                End Try

                ' Tally returns each column as a flat run of sibling elements under ENVELOPE. The
                ' lists below line up only by position: item i of each list is voucher i.
                Dim oRoot As XmlNodeList = oXMLDoc.DocumentElement.SelectNodes("/ENVELOPE")

                ' Each column uses the same four names: a node cursor, its node list, the current
                ' text, and an ArrayList that collects the text in document order.
                Dim oNodeVchDate As XmlNode
                Dim oNodeVchDateList As XmlNodeList
                Dim DBVchDate As String = Nothing
                Dim AryVoucherDate As New ArrayList

                Dim oNodeVchLedAccount As XmlNode
                Dim oNodeVchLedAccountList As XmlNodeList
                Dim DBVchLedAccount As String = Nothing
                Dim AryVchLedAccount As New ArrayList


                Dim oNodeVchType As XmlNode
                Dim oNodeVchTypeList As XmlNodeList
                Dim DBVchType As String = Nothing
                Dim AryVchType As New ArrayList

                Dim oNodeExplVchNumber As XmlNode
                Dim oNodeExplVchNumberList As XmlNodeList
                Dim DBExplVchNumber As String = Nothing
                Dim AryExplVchNumber As New ArrayList

                Dim oNodeVchDrAmt As XmlNode
                Dim oNodeVchDrAmtList As XmlNodeList
                Dim DBVchDrAmt As String = Nothing
                Dim AryVchDrAmt As New ArrayList

                Dim oNodeVchCrAmt As XmlNode
                Dim oNodeVchCrAmtList As XmlNodeList
                Dim DBVchCrAmt As String = Nothing
                Dim AryVchCrAmt As New ArrayList

                ' The absolute path /ENVELOPE yields the root element when it has that name, so
                ' this loop body runs once for such a reply and not at all otherwise.
                For Each oNode As XmlNode In oRoot

                    Dim oNodeVchDateCount As Integer = 0

                    ' Only direct DSPVCHDATE children of ENVELOPE are taken, in document order,
                    ' and this list's Count later fixes how many vouchers are read.
                    oNodeVchDateList = oNode.SelectNodes("DSPVCHDATE")
                    For Each oNodeVchDate In oNodeVchDateList
                        Try
                            DBVchDate = oNodeVchDate.InnerText
                            ' Each date is stored wrapped, for example as CDate('x') for a date
                            ' text x. The paste then leaves it as text, and Excel converts it only
                            ' when the Replace after the loop strips the wrapper from column A.
                            DBVchDate = "CDate(" & "'" & DBVchDate & "')"
                            AryVoucherDate.Add(DBVchDate)

                        Catch expVchDt As Exception
                        End Try
                    Next

                    oNodeVchLedAccountList = oNode.SelectNodes("DSPVCHLEDACCOUNT")
                    For Each oNodeVchLedAccount In oNodeVchLedAccountList
                        Try
                            DBVchLedAccount = oNodeVchLedAccount.InnerText
                            AryVchLedAccount.Add(DBVchLedAccount)

                        Catch expVchLedAccount As Exception
                        End Try
                    Next


                    oNodeVchTypeList = oNode.SelectNodes("DSPVCHTYPE")
                    For Each oNodeVchType In oNodeVchTypeList
                        Try
                            If oNodeVchType.InnerText <> "" Then
                                DBVchType = oNodeVchType.InnerText
                            Else
                                ' An empty type becomes "-" so that this list keeps one entry per
                                ' voucher.
                                DBVchType = "-"
                            End If
                            AryVchType.Add(DBVchType)

                        Catch expVchType As Exception
                        End Try
                    Next

                    oNodeExplVchNumberList = oNode.SelectNodes("DSPEXPLVCHNUMBER")
                    For Each oNodeExplVchNumber In oNodeExplVchNumberList
                        Try
                            If oNodeExplVchNumber.InnerText <> "" Then
                                DBExplVchNumber = oNodeExplVchNumber.InnerText
                                ' Drops the first six characters, trims, then drops the last one.
                                ' For example, "abcdef 12)" becomes "12". Text of six characters
                                ' or fewer throws, and the catch then adds "-" for that node.
                                DBExplVchNumber = DBExplVchNumber.Remove(0, 6)
                                DBExplVchNumber = DBExplVchNumber.Trim()
                                DBExplVchNumber = DBExplVchNumber.Remove(DBExplVchNumber.Length - 1)
                            Else
                                DBExplVchNumber = "-"
                            End If
                            AryExplVchNumber.Add(DBExplVchNumber)

                        Catch expExplVchType As Exception
                            AryExplVchNumber.Add("-")
                        End Try
                    Next

                    oNodeVchDrAmtList = oNode.SelectNodes("DSPVCHDRAMT")
                    For Each oNodeVchDrAmt In oNodeVchDrAmtList
                        Try
                            DBVchDrAmt = oNodeVchDrAmt.InnerText
                            ' Debit amounts lose every minus sign. Credit amounts are kept as
                            ' Tally sends them.
                            DBVchDrAmt = DBVchDrAmt.Replace("-", "")
                            AryVchDrAmt.Add(DBVchDrAmt)

                        Catch expVchDrAmount As Exception
                        End Try
                    Next

                    oNodeVchCrAmtList = oNode.SelectNodes("DSPVCHCRAMT")
                    For Each oNodeVchCrAmt In oNodeVchCrAmtList
                        Try
                            DBVchCrAmt = oNodeVchCrAmt.InnerText
                            AryVchCrAmt.Add(DBVchCrAmt)

                        Catch expVchCrAmount As Exception
                        End Try
                    Next

                    ' Every list is read at the same index i as the dates. The type lookup just
                    ' below is outside any inner Try, so a type list shorter than the date list
                    ' throws to the outer Catch and ends this ledger's remaining rows. A short
                    ' list for any other column only leaves that cell empty.
                    For i = 0 To oNodeVchDateList.Count - 1
                        ' Only journal vouchers ("Jrnl") reach the grid. All other voucher types
                        ' are read but dropped.
                        If AryVchType(i).ToString = "Jrnl" Then
                            DGV_LedVch_Summary.Rows.Add()
                            ' Each cell is set in its own Try, so one missing or bad value leaves
                            ' only that cell empty and the row is still kept.
                            Try
                                ' The grid columns map to sheet columns A to G: date, ledger,
                                ' account, type, number, debit, credit. The formatting below
                                ' depends on that order.
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(0).Value = AryVoucherDate(i)
                            Catch exp As Exception
                            End Try

                            Try
                                ' References such as "&amp;" and "&#194;" are undone for display.
                                Ledger = System.Net.WebUtility.HtmlDecode(Ledger)
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(1).Value = Ledger
                            Catch exp As Exception
                            End Try

                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(2).Value = AryVchLedAccount(i)
                            Catch exp As Exception
                            End Try

                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(3).Value = AryVchType(i)
                            Catch exp As Exception
                            End Try

                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(4).Value = AryExplVchNumber(i)
                            Catch exp As Exception
                            End Try

                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(5).Value = AryVchDrAmt(i)
                            Catch exp As Exception
                            End Try

                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(6).Value = AryVchCrAmt(i)
                            Catch exp As Exception
                            End Try
                        End If
                    Next

                Next
            Catch exp As Exception
                ' A parse failure ends the progress display for this ledger only, and the loop
                ' continues.
                EndProgressBar()
            End Try
        Next

        GFName = "SalesTransAccountingJV"

        ' The grid is filled across all ledgers, so this sheet appears only when no ledger gave a
        ' journal row.
        If DGV_LedVch_Summary.RowCount = 0 Then
            Try

                Dim objSheet As Object
                ' Worksheets.Add with the After argument makes the new sheet active, and every
                ' following line works on ActiveSheet.
                objSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))


                Dim SheetFile As String = "SalesTransAccountingJV"

                Try
                    ' When ListOfSheetNames or the rename throws, the sheet keeps the default name
                    ' Excel gave it.
                    SheetFileName = ListOfSheetNames(SheetFile)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
                Catch expSheetname As Exception
                End Try

                ' A1:XFD1048576 is every cell of the sheet: 16,384 columns by 1,048,576 rows.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                Globals.ThisAddIn.Application.Selection.ClearContents()

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "No Records Found"
                ' The selection is still the whole sheet at this point, because setting a cell's
                ' value does not change the selection. The whole sheet turns bold, A1 included.
                Globals.ThisAddIn.Application.Selection.Font.Bold = True
                Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

            Catch exp As Exception
                ' An error while writing the empty sheet jumps to NoRecordFound and so skips the
                ' Exit Sub below.
                GoTo NoRecordFound
            End Try
            ' Leaves before FreezeHeaderRow and the column clean-up. Only the error path through
            ' NoRecordFound reaches them with an empty grid.
            Exit Sub
' From this label control passes End If and reaches FreezeHeaderRow. With the grid still empty,
' the test after that takes its first branch, which only strips the date wrapper from column A.
NoRecordFound:

        Else

            ' Setting Validation to No here means the test after FreezeHeaderRow always takes its
            ' Else branch for a filled grid, whatever the last ledger left in the field.
            Validation = "No"

            Dim objwbtcs As Object
            objwbtcs = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))


            Dim SheetFile As String = "SalesTransAccountingJV"

            Try
                SheetFileName = ListOfSheetNames(SheetFile)
                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
            Catch expSheetname As Exception
            End Try

            Try
                Delimiters()
            Catch exp As Exception
            End Try

            Dim myCnt As Integer = 0

            For myCnt = 0 To DGV_LedVch_Summary.Columns.Count - 1
                ' Row 1 gets the grid's column headers.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, myCnt + 1) = DGV_LedVch_Summary.Columns(myCnt).HeaderText.ToString
            Next

            Dim ws As Object = Globals.ThisAddIn.Application.ActiveSheet
            ' Missing.Value fills the optional second argument of Range, so Range gets a single
            ' address.
            Dim misValue As Object = System.Reflection.Missing.Value

            With ws
                .Range("A1", misValue).EntireRow.Font.Bold = True

                ' Leaving header text out of the copy stops the header row from being pasted
                ' twice, because row 1 already holds the headers written above.
                DGV_LedVch_Summary.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_LedVch_Summary.SelectAll()

                ' With every cell selected, GetClipboardContent gives the grid as text with cells
                ' separated by tabs and rows by line breaks.
                Dim s As String = TryCast(DGV_LedVch_Summary.GetClipboardContent.GetData(DataFormats.UnicodeText), String)
                ' Setting the text as Unicode keeps letters such as ô in ledger and account names
                ' when they are pasted.
                Clipboard.SetText(s, TextDataFormat.UnicodeText)

                ' The paste range starts at row 2 and ends at row RowCount + 1. For example, 40
                ' grid rows end at row 41.
                .Range("A2:" & ConvertToLetter(DGV_LedVch_Summary.ColumnCount) & DGV_LedVch_Summary.RowCount + 1, misValue).Select()
                ' Worksheet.Paste with no destination pastes at the current selection, and the
                ' tab-separated text is split across columns A onwards.
                .Paste()
                Clipboard.Clear()
            End With
            releaseObject1(ws)

            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            ' These sheet-wide alignments are only defaults. The header row and columns A to G are
            ' aligned again further down, and those later settings are the ones that remain.
            With Globals.ThisAddIn.Application.ActiveSheet.UsedRange
                .VerticalAlignment = XlVAlign.xlVAlignTop
                .HorizontalAlignment = XlHAlign.xlHAlignLeft
            End With


            With Globals.ThisAddIn.Application.ActiveSheet
                .Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                ' FreezePanes freezes above and to the left of the active cell. With row 2
                ' selected the active cell is A2, so only row 1 stays fixed while scrolling.
                .Rows(2).Select()
            End With

            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            With Globals.ThisAddIn.Application.ActiveSheet
                ' The header row is centred here, but the Else branch after FreezeHeaderRow aligns
                ' row 1 to the left again, so the left alignment is what remains on a filled
                ' sheet.
                .Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                .Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                .Cells(1, 1).EntireRow.font.bold = True
                .columns.autofit()
            End With

            ' Columns are capped at a width of 80 and wrapped, so long narrations or account names
            ' do not stretch the sheet.
            For myCnt = 0 To (Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1)
                ' For example, a column that Autofit widened to 120 is cut to 80 and wrapped,
                ' while a column at 60 is left as it is.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, myCnt + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, myCnt + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, myCnt + 1).select()
            Next
        End If
        ' FreezeHeaderRow runs after both the filled-grid branch and the NoRecordFound error path.
        FreezeHeaderRow()

        ' Only two paths reach this test. The filled-grid branch has just set Validation to No and
        ' so takes the Else, while the NoRecordFound path arrives with an empty grid and takes the
        ' first branch.
        If DGV_LedVch_Summary.RowCount = 0 Or Validation = "Yes" Then

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
                ' Excel reads a replaced cell as if it were typed, so removing "CDate('" and "')"
                ' lets recognisable dates become date values.
                Globals.ThisAddIn.Application.Selection.Replace(What:="CDate(" & "'", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Catch exp As Exception
            End Try

        Else
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
            ' Unlike the branch above, these two Replace calls are not inside a Try, so an Excel
            ' error here ends the method before the later formatting runs.
            Globals.ThisAddIn.Application.Selection.Replace(What:="CDate(" & "'", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

            Try
                Call HormoniseColName()
            Catch exp As Exception
            End Try

            Try
                ' With only A1 selected, AutoFilter applies to the whole contiguous block around
                ' it, which takes in the header row and every pasted row.
                Globals.ThisAddIn.Application.Range("A1").Select()
                ' Turns on AutoFilter over the block that starts at A1.
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch exp As Exception
            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()


            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                ' Column A (date) is right-aligned, B and C (ledger, account) left, D to F (type,
                ' number, debit) right, and G (credit) left.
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
            Catch exp As Exception
            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").EntireColumn.Select()
                ' F and G hold the debit and credit amounts.
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch exp As Exception
            End Try

            Try

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                ' This left alignment of row 1 comes after the centring done earlier, so the
                ' header row ends up left-aligned.
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            Catch exp As Exception
            End Try

            Try
                ' Deletes rows whose voucher type cell in D is blank. SpecialCells throws when
                ' there are none, and the Catch ignores that.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("D").SpecialCells(Microsoft.Office.Interop.Excel.XlCellType.xlCellTypeBlanks).EntireRow.Delete()
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            Catch exp As Exception
            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' The sort keys and the range come from Application.Range, which resolves on the
                ' active sheet, while the Sort object belongs to the sheet named by LedgerName1.
                ' Any error is caught and ignored.
                With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1)
                    .Sort.SortFields.Clear()
                    ' Sorts by date, then voucher type, then voucher number, with row 1 treated as
                    ' a header.
                    .Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("A2:A1048576"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                    .Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("D2:D1048576"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                    .Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("E2:E1048576"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                    With .Sort
                        ' The range covers the whole sheet, and Header xlYes keeps row 1 out of
                        ' the sort.
                        .SetRange(Globals.ThisAddIn.Application.Range("A1:XFD1048576"))
                        .Header = XlYesNoGuess.xlYes
                        .MatchCase = False
                        .Orientation = Microsoft.Office.Interop.Excel.Constants.xlBoth
                        ' SortMethod affects only Chinese text; other values sort in the usual
                        ' order.
                        .SortMethod = XlSortMethod.xlPinYin
                        .Apply()
                    End With
                End With
            Catch exp As Exception
            End Try

            Try
                ' This clean-up runs only in the filled-grid branch. On the empty-grid paths, any
                ' test_Db.XML file is left where it is.
                If System.IO.File.Exists(pfFolderPath & "\WINCER\ZENTEMEX\test_Db.XML") Then
                    ' Removes the scratch XML that the parse fallback may have written.
                    System.IO.File.Delete(pfFolderPath & "\WINCER\ZENTEMEX\test_Db.XML")
                End If
            Catch exp As Exception
            End Try
        End If
    End Sub
End Class
End Namespace
