' For each ledger name in Ary_GSTLiabilities4Ledgers, the method builds an XML export request for
' the "Ledger Vouchers" report over the range set in the two date pickers, sends it, and turns the
' returned vouchers into a new Excel worksheet. Before sending, the name is rewritten into
' XML-safe character references. Afterwards the accented letter found in the name is written back
' into the response text wherever it came back as "?" or the Unicode replacement character. The
' cleaned response is parsed with XmlDocument into parallel lists of date, account, type, number,
' debit and credit that fill DGV_LedVch_Summary row by row, and the grid is pasted through the
' clipboard into a sheet named after the ledger, which is then formatted, filtered and sorted. The
' grid and the Ledger, Validation, RequestXML and LedgerName1 fields are shared across iterations
' and are overwritten on each pass.
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Xml
Imports Microsoft.Office.Interop
Imports WINCER_PF

Partial Public Class Frm_LedgerScrutiny_3
    Inherits System.Windows.Forms.Form

    '=============================================================================
    '                       GST Liabilities Ledger Option
    '=============================================================================
    '------------------------- Separate Worksheet Logic --------------------------
    Private Sub GSTLiabilitiesDuringYear4LedgerOption_SepWSLogic()

        '----------------- Details of Other Duties / Taxes Informations as per Records -----------------

        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        ' DataSource is cleared first because a DataGridView that is bound to a data source does
        ' not allow its rows to be cleared directly, and Rows.Clear would throw.
        DGV_LedVch_Summary.DataSource = Nothing
        DGV_LedVch_Summary.Rows.Clear()

        ' The progress bar is started once before the loop, while EndProgressBar is called inside
        ' each pass, on success and failure paths alike.
        STartProgressBar()

        Dim Response As String = Nothing

        ' RequestXML is a field rather than a local and is rebuilt for each ledger inside the
        ' loop.
        RequestXML = Nothing

        ' Each name gets one pass: request, text cleanup of the response, parsing into the grid,
        ' and then a worksheet only when the grid ends up with rows. Ledger is a field, so the
        ' escaped and later decoded value it holds is the one that names the sheet.
        For Each Ary_Values As Object In Ary_GSTLiabilities4Ledgers

            ' The escaping steps below all work on this one field, and every later step of the
            ' pass reads the rewritten value.
            Ledger = Ary_Values.ToString()

            '------------ Handle Special Characters -----------

            If Ledger.Contains("&") Then

                ' Each check below runs in turn, so every listed character found in a name is
                ' replaced. The escaped form is required because Ledger is pasted as-is into
                ' LEDGERNAME in the request XML below.
                Try
                    Ledger = Ledger.Replace("&", "&amp;")
                Catch ex As Exception

                End Try

            End If
            ' Double quotes are removed from the name rather than escaped, so a name that contains
            ' them is requested without them.
            If Ledger.Contains("""") Then

                Try
                    Ledger = Ledger.Replace("""", "")
                Catch ex As Exception

                End Try

            End If
            ' Accented letters are sent as decimal character references. The same references are
            ' tested after the response arrives to decide which letter to put back into the
            ' response text.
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

            '------------ Handle Special Characters -----------


            Try

                ' The request asks for the "Ledger Vouchers" report of a single ledger, with
                ' voucher numbers exploded and narration and bill explosion turned off. SVFROMDATE
                ' and SVTODATE come from the two date pickers as day/month/year with no zero
                ' padding, so day 5 of month 3 is written as "5/3/" followed by the year.
                RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Ledger Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>" & "$$SysName:XML" & "</SVEXPORTFORMAT><LEDGERNAME>" & Ledger & "</LEDGERNAME></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=" & Chr(34) & "Ledger Vouchers" & Chr(34) & " ISMODIFY=" & Chr(34) & "Yes" & Chr(34) & "><ADD>" & " SET:ExplodeVNum " & ":" & Chr(34) & "Yes" & Chr(34) & "</ADD><ADD>" & " SET: ExplodeFlag " & ":" & Chr(34) & "No" & Chr(34) & "</ADD><ADD>" & " SET: SVFROMDATE " & ":" & Chr(34) & Dtp_StartDate_Ext.Value.Day & "/" & Dtp_StartDate_Ext.Value.Month & "/" & Dtp_StartDate_Ext.Value.Year & Chr(34) & "</ADD><ADD>" & " SET: SVTODATE " & ":" & Chr(34) & Dtp_EndDate_Ext.Value.Day & "/" & Dtp_EndDate_Ext.Value.Month & "/" & Dtp_EndDate_Ext.Value.Year & Chr(34) & "</ADD><ADD>" & " SET: ExplodeNarrFlag " & ":" & Chr(34) & "No" & Chr(34) & "</ADD><ADD>" & " SET: DBBillExplodeFlag " & ":" & Chr(34) & "No" & Chr(34) & "</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"


                Response = Nothing

                ' Response_TallyRequest takes no arguments; the request text is held in the
                ' RequestXML field, which is assigned just above.
                Response = Response_TallyRequest()



                ' Only the first matching ElseIf branch runs. A name with two different accented
                ' letters therefore gets every "?" in the response turned into whichever letter
                ' comes first in this order. For example, a name holding both Â and ê has all "?"
                ' replaced by Â. These replacements act on the whole response, not only on the
                ' ledger name inside it.
                If Ledger.Contains("&#194;") Then
                    Try
                        Response = Response.Replace("?", "Â")
                    Catch ex As Exception

                    End Try


                    Try
                        ' The Unicode replacement character is mapped to the same letter as "?",
                        ' so either form of a lost character is restored.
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
                    ' With no accented letter in the name, every "?" in the response is dropped.
                    ' If Response is Nothing, this line throws into the outer Catch, which reports
                    ' no response and moves on to the next ledger.
                    Response = Response.Replace("?", "")

                End If

                ' An empty envelope means the ledger has no vouchers. Validation becomes "Yes" and
                ' the rest of the pass is skipped, so no worksheet is added for this ledger.
                If Response.Contains("<ENVELOPE></ENVELOPE>") Then
                    Validation = "Yes"
                    Continue For
                Else
                    Validation = "No"
                End If

                Try
                    ' HttpReplace runs here inside the request Try, and again right after that
                    ' block when no exception occurred.
                    HttpReplace()
                Catch ex As Exception

                End Try

            Catch ex As Exception

                ' Any failure from building the request through the envelope check lands here. The
                ' progress bar is ended, screen updating is restored, a message is shown, and the
                ' loop goes on with the next ledger.
                EndProgressBar()

                Globals.ThisAddIn.Application.ScreenUpdating = True

                MessageBox.Show("No response received from Tally", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Continue For
            End Try

            '-----------
            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            Dim RTxt As String = Nothing

            RTxt = RTxt_XML.Text


            ' From here on RTxt carries the response through the text cleanup, and it is copied
            ' back into Response once that is done.
            RTxt = Response


            '----------- Copy the respective response to the Clipboard (If required) --------------

            If Not String.IsNullOrEmpty(RTxt) Then System.Windows.Forms.Clipboard.SetText(RTxt)

            ' Worksheets.Add makes the new sheet the active one, so the ActiveSheet.Delete further
            ' down removes this same sheet and leaves the workbook as it was.
            Dim ActiveSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

            Try


                Try
                    ' Carriage returns and line feeds become spaces, so the whole response sits on
                    ' one line. The tag patterns below rely on that, since the last one expects
                    ' two elements separated only by spaces.
                    RTxt = RTxt.Replace(vbCr, " ")

                Catch ex As Exception

                End Try

                Try
                    RTxt = RTxt.Replace(vbLf, " ")
                Catch ex As Exception

                End Try

                ' Empty DSPVCHDATE elements are removed here so that they do not produce rows,
                ' because the grid gets one row per remaining DSPVCHDATE node.
                If RTxt.Contains("<DSPVCHDATE></DSPVCHDATE>") Then

                    RTxt = RTxt.Replace("<DSPVCHDATE></DSPVCHDATE>", "")
                End If

                If RTxt.Contains("</DSPVCHCRAMT>") Then

                    ' An empty VCHLEDNARREXPLOSION element is inserted after every closing
                    ' credit-amount tag.
                    RTxt = RTxt.Replace("</DSPVCHCRAMT>", "</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>")

                End If

                ' Where a real VCHLEDNARREXPLOSION already followed a credit amount after exactly
                ' this run of spaces, the inserted empty one is taken out again. Each credit
                ' amount then has a single such element after it. Any other amount of whitespace
                ' between the two leaves both in place.
                If RTxt.Contains("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>") Then

                    RTxt = RTxt.Replace("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>", "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>")

                End If

            Catch ex As Exception

            End Try

            Response = RTxt

            Try
                ' Every double quote is stripped from the response, including those around
                ' attribute values, and leading and trailing whitespace is trimmed.
                Response = Response.Replace(Chr(34), "").Trim
            Catch ex As Exception

            End Try

            Try
                System.Windows.Forms.Clipboard.Clear()

            Catch ex As Exception

            End Try

            Try

                Globals.ThisAddIn.Application.DisplayAlerts = False

                ' With DisplayAlerts False, Excel deletes the sheet without asking for
                ' confirmation.
                Globals.ThisAddIn.Application.ActiveSheet.Delete

            Catch ex As Exception

            End Try

            EndProgressBar()

            ' The text passed in contains Ledger in its escaped form, so a name with & appears as
            ' &amp; here.
            processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")

            '------------------- Error Handling Script -------------------------

            '----------- Check the Server for Data Response (End) ------------

            If Response = Nothing Then

                ' Comparing a string with Nothing in Visual Basic treats an empty string as equal,
                ' so an empty response also takes this branch and skips the regex cleanup.
                EndProgressBar()

            Else

                Try

                    Dim Content As String = Response

                    ' Encoded CR/LF pairs, single CR or LF and &quot; entities are removed as text
                    ' before the XML is parsed.
                    Dim pattern As String = "&#13;&#10;|&#10;|&#13;|&quot;"
                    Dim reg As New Regex(pattern, RegexOptions.Compiled)
                    Dim replacement As String = ""
                    ' For example, "A&#13;&#10;B&quot;" becomes "AB". The alternatives are tried
                    ' left to right, so a CR/LF pair is removed as one match.
                    Dim result As String = reg.Replace(Content, replacement)

                    Response = result

                Catch ex As Exception

                End Try

            End If

            '--------------

            Try
                ' The character with code 5 is not allowed in XML 1.0 text and XmlDocument.Load
                ' would reject it, so it is turned into a space before parsing.
                Response = Response.Replace(Chr(5), " ")

            Catch ex As Exception

            End Try

            ' The grid is cleared on every pass, so it only ever holds the rows of the ledger
            ' currently being processed.
            DGV_LedVch_Summary.Rows.Clear()

            Try

                Dim doc As New Xml.XmlDocument

                Try
                    ' The cleaned text is first parsed straight from memory.
                    doc.Load(New StringReader(Response))
                Catch ex As Exception
                    ' If parsing fails, the response is handed to GetNewXMLFile and the document
                    ' is loaded from test_Db.XML under pfFolderPath instead. If that load also
                    ' fails, the outer Catch ends the progress bar and the grid stays empty, so no
                    ' sheet is made.
                    GetNewXMLFile(Response)
                    doc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try

                Try
                    Response = Response.Replace("&amp:", "&")
                Catch ex As Exception

                End Try

                ' The absolute path "/ENVELOPE" matches the root element only when it is named
                ' ENVELOPE. Any other root gives an empty list and no rows.
                Dim NodeList As XmlNodeList = doc.DocumentElement.SelectNodes("/ENVELOPE")

                ''''''''''''''''''''''''''''''''''''''''''''''''''''''

                Dim MasterNumber As String = Nothing
                ' Six parallel lists, one per grid column, are filled in document order, and row i
                ' of the grid takes item i from each. They line up only when every voucher adds
                ' exactly one entry to every list.
                Dim MasteColArray As New ArrayList

                Dim VoucherDateNumber As String = Nothing
                Dim VoucherDateColArray As New ArrayList

                Dim VoucherTyNature As String = Nothing
                Dim VoucherTyNatureArray As New ArrayList

                Dim VoucherNoDetails As String = Nothing
                Dim VoucherNoDetailsArray As New ArrayList

                Dim VoucherDrAmtNumber As String = Nothing
                Dim VoucherDrAmtArray As New ArrayList

                Dim VoucherCrAmtNumber As String = Nothing
                Dim VoucherCrAmtArray As New ArrayList

                For Each xn As XmlNode In NodeList

                    Dim i As Integer = 0

                    '---------------------  Voucher Date Number -------------------------

                    Dim xnList As XmlNodeList = xn.SelectNodes("DSPVCHDATE")

                    For Each xn1 As XmlNode In xnList

                        Try

                            If xn1.InnerText <> "" Then

                                MasterNumber = xn1.InnerText

                                ' The date text is wrapped as CDate('…'), so X becomes CDate('X').
                                ' The wrapper is stripped from column A again after the data has
                                ' been pasted into the sheet.
                                MasterNumber = "CDate(" & "'" & MasterNumber & "'" & ")"
                                MasteColArray.Add(MasterNumber)

                            Else

                                ' An empty date only sets "-" on the variable and adds nothing to
                                ' the list, so the list can be shorter than the number of date
                                ' nodes.
                                MasterNumber = "-"

                            End If

                        Catch ex As Exception

                        End Try

                    Next

                    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

                    Dim xnList2 As XmlNodeList = xn.SelectNodes("DSPVCHLEDACCOUNT")

                    For Each xn2 As XmlNode In xnList2

                        Try

                            ' This list takes the text of DSPVCHLEDACCOUNT nodes as it stands,
                            ' including empty text, and fills grid column 2.
                            VoucherDateNumber = xn2.InnerText

                            VoucherDateColArray.Add(VoucherDateNumber)


                        Catch ex As Exception

                        End Try

                    Next

                    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

                    Dim xnList3 As XmlNodeList = xn.SelectNodes("DSPVCHTYPE")

                    For Each xn3 As XmlNode In xnList3

                        Try
                            If xn3.InnerText <> "" Then

                                VoucherTyNature = xn3.InnerText

                            Else

                                ' An empty type is stored as "-", so this list keeps one entry for
                                ' each DSPVCHTYPE node.
                                VoucherTyNature = "-"
                            End If

                            VoucherTyNatureArray.Add(VoucherTyNature)

                        Catch ex As Exception

                        End Try

                    Next


                    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

                    Dim xnList4 As XmlNodeList = xn.SelectNodes("DSPEXPLVCHNUMBER")

                    For Each xn4 As XmlNode In xnList4

                        Try
                            If xn4.InnerText <> "" Then


                                VoucherNoDetails = xn4.InnerText

                                ' The first six characters are dropped, then the remainder is
                                ' trimmed and its last character removed. For example, "123456 AB7
                                ' " becomes " AB7 ", then "AB7", then "AB". If nothing but
                                ' whitespace is left after the first six characters, Remove
                                ' throws, the Catch swallows it, and nothing is added for that
                                ' node.
                                VoucherNoDetails = VoucherNoDetails.Remove(0, 6)
                                VoucherNoDetails = VoucherNoDetails.Trim.Remove(VoucherNoDetails.Trim.Length - 1)


                            Else
                                VoucherNoDetails = "-"
                            End If

                            VoucherNoDetailsArray.Add(VoucherNoDetails)

                        Catch ex As Exception

                        End Try

                    Next

                    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

                    Dim xnList5 As XmlNodeList = xn.SelectNodes("DSPVCHDRAMT")

                    For Each xn5 As XmlNode In xnList5

                        Try


                            VoucherDrAmtNumber = xn5.InnerText

                            ' Every minus sign is removed from the debit amount, so "-1500.00"
                            ' becomes "1500.00". Credit amounts below are kept exactly as
                            ' received.
                            VoucherDrAmtNumber = VoucherDrAmtNumber.Replace("-", "")

                            VoucherDrAmtArray.Add(VoucherDrAmtNumber)

                        Catch ex As Exception

                        End Try

                    Next


                    '''''''''''''''''''''''''''''''''''''''''''''

                    Dim xnList6 As XmlNodeList = xn.SelectNodes("DSPVCHCRAMT")

                    For Each xn6 As XmlNode In xnList6

                        Try


                            VoucherCrAmtNumber = xn6.InnerText


                            VoucherCrAmtArray.Add(VoucherCrAmtNumber)

                        Catch ex As Exception

                        End Try

                    Next


                    ' The number of rows equals the number of DSPVCHDATE nodes. When a list holds
                    ' fewer items than that, Item(i) throws and the Catch leaves that one cell
                    ' blank while the rest of the row is filled.
                    For i = 0 To (xnList.Count - 1)

                        ' Rows are appended at the end, so RowCount - 1 always addresses the row
                        ' just added.
                        DGV_LedVch_Summary.Rows.Add()


                        Try

                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(0).Value = MasteColArray.Item(i)

                        Catch ex As Exception

                        End Try
                        Try
                            ' Character references such as "&amp;" and "&#194;" are turned back for display.
                            Ledger = System.Net.WebUtility.HtmlDecode(Ledger)

                            ' Every row of this ledger gets the same decoded name in column 1.
                            ' Ledger keeps the decoded text afterwards, and that text feeds the
                            ' sheet name below.
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(1).Value = Ledger

                        Catch ex As Exception

                        End Try

                        Try

                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(2).Value = VoucherDateColArray.Item(i)

                        Catch ex As Exception

                        End Try

                        Try

                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(3).Value = VoucherTyNatureArray.Item(i)

                        Catch ex As Exception

                        End Try

                        Try

                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(4).Value = VoucherNoDetailsArray.Item(i)

                        Catch ex As Exception

                        End Try

                        Try

                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(5).Value = VoucherDrAmtArray.Item(i)

                        Catch ex As Exception

                        End Try

                        Try

                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(6).Value = VoucherCrAmtArray.Item(i)

                        Catch ex As Exception

                        End Try

                    Next


                Next


            Catch ex As Exception

                EndProgressBar()


            End Try

            ' With no rows, no worksheet is created for this ledger and the loop moves on to the
            ' next one.
            If DGV_LedVch_Summary.RowCount = 0 Then

                EndProgressBar()

            Else

                '--------------------------------------------------------------------------------------------------------------------------------

                Validation = "No"

                Globals.ThisAddIn.Application.ActiveWorkbook.Activate()


                ' A second sheet is added after the active one and becomes active itself. All the
                ' writing and formatting that follows reaches it through ActiveSheet.
                ActiveSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                Dim sheetname As String = GFName

                Try

                    ' If ListOfSheetNames throws, the renaming below is skipped and the new sheet
                    ' keeps the default name Excel gave it.
                    SheetFileName = ListOfSheetNames(sheetname)

                    Try
                        ' The sheet name is built by turning "&amp;" back into "&", applying
                        ' REMOVEALPHANUMERIC, and turning spaces into underscores. It is then cut
                        ' to 31 characters, the most Excel allows in a sheet name. For shorter
                        ' names Substring throws, and the Catch keeps the whole name.
                        LedgerName1 = Ledger.Replace("&amp;", "&")

                        LedgerName1 = REMOVEALPHANUMERIC(LedgerName1)

                        LedgerName1 = LedgerName1.Replace(" ", "_")

                        Try
                            LedgerName1 = LedgerName1.Substring(0, 31)

                        Catch ex As Exception
                            LedgerName1 = LedgerName1
                        End Try

                        ' If Excel rejects this name, for example because a sheet already has it,
                        ' the Catch builds a different one.
                        Globals.ThisAddIn.Application.ActiveSheet.Name = LedgerName1
                    Catch ex As Exception

                        LedgerName1 = Ledger.Replace("&amp;", "&")

                        LedgerName1 = REMOVEALPHANUMERIC(LedgerName1)

                        LedgerName1 = LedgerName1.Replace(" ", "_")

                        Try
                            LedgerName1 = LedgerName1.Substring(0, 20)

                        Catch ex1 As Exception
                            LedgerName1 = LedgerName1
                        End Try

                        ' The fallback keeps at most 20 characters and appends "_" plus the
                        ' current millisecond, which runs from 0 to 999. A 25-character name, for
                        ' example, becomes its first 20 characters plus "_" plus a value such as
                        ' "407", 24 characters in all. If this name is rejected as well, the outer
                        ' Catch leaves the default name in place.
                        LedgerName1 = LedgerName1 & "_" & Now.Millisecond

                        Globals.ThisAddIn.Application.ActiveSheet.Name = LedgerName1

                    End Try

                Catch ex As Exception

                End Try

                Try

                    Delimiters()

                Catch ex As Exception

                End Try

                Dim iColHeaderSRS1 As Integer = 0

                For iColHeaderSRS1 = 0 To DGV_LedVch_Summary.Columns.Count - 1

                    ' Row 1 receives the grid's column header texts, one per column, in grid
                    ' order.
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, iColHeaderSRS1 + 1) = DGV_LedVch_Summary.Columns.Item(iColHeaderSRS1).HeaderText.ToString
                Next

                Dim Sheet = Globals.ThisAddIn.Application.ActiveSheet
                ' Passing Missing for the optional second corner makes Range("A1", Missing) the
                ' single cell A1, so EntireRow bolds the header row.
                Dim Missing As Object = System.Reflection.Missing.Value

                With Sheet

                    .Range("A1", Missing).EntireRow.Font.Bold = True

                    '---------------------------------------------------------------------------

                    DGV_LedVch_Summary.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText

                    DGV_LedVch_Summary.SelectAll()

                    ' The grid's Unicode clipboard text separates columns with tabs and rows with
                    ' line breaks, and Excel splits that back into cells on Paste.
                    Dim datas As String = TryCast(DGV_LedVch_Summary.GetClipboardContent.GetData(DataFormats.UnicodeText), String)

                    Windows.Forms.Clipboard.SetText(datas, TextDataFormat.UnicodeText)

                    ' The target runs from A2 to the last grid column and down to row RowCount +
                    ' 1, so 10 grid rows end at row 11.
                    .Range("A2:" & GlobalVariable1.ConvertToLetter(DGV_LedVch_Summary.ColumnCount) & (DGV_LedVch_Summary.RowCount + 1), Missing).Select()

                    .Paste()

                    Windows.Forms.Clipboard.Clear()

                End With

                ' Only the Sheet variable is released here; later calls reach the sheet again
                ' through Application.ActiveSheet.
                releaseObject1(Sheet) 'Release COM Object

                '----------------- Tab color -------------------------

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                '--------------- FREEZE FORMULA -------------


                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                ' With row 2 selected, FreezePanes keeps row 1 in view while the data scrolls.
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                '==========================

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                '---------------------
                '------------------ column width ------------------

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                Dim i_HysRowLvl2 As Object

                ' Every used column has already been autofitted. Any column still wider than 80 is
                ' capped at 80 and set to wrap its text.
                For i_HysRowLvl2 = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i_HysRowLvl2 + 1).entirecolumn.select
                    If (Globals.ThisAddIn.Application.Selection.ColumnWidth > 80) Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, i_HysRowLvl2 + 1).entirecolumn.WrapText = True
                    End If

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i_HysRowLvl2 + 1).select()
                Next

                '----------------- freeze header - Worksheet ----------------------

                FreezeHeaderRow()

                '-------------------------------

                If DGV_LedVch_Summary.RowCount = 0 Or Validation = "Yes" Then

                    Try

                        Globals.ThisAddIn.Application.DisplayAlerts = False

                        Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()

                        ' These two replacements strip the CDate(' prefix and the ') suffix added
                        ' during parsing, leaving just the date text in column A, so CDate('X')
                        ' becomes X.
                        Globals.ThisAddIn.Application.Selection.Replace(What:="CDate(" & "'", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False,
                   SearchFormat:=False, ReplaceFormat:=False)

                        Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False,
                           SearchFormat:=False, ReplaceFormat:=False)
                    Catch ex As Exception

                    End Try

                Else

                    Globals.ThisAddIn.Application.DisplayAlerts = False

                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()

                    ' The same prefix and suffix removal is applied to column A, here without a
                    ' surrounding Try, so an error raised by Replace would not be caught at this
                    ' level.
                    Globals.ThisAddIn.Application.Selection.Replace(What:="CDate(" & "'", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False,
                       SearchFormat:=False, ReplaceFormat:=False)

                    Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False,
                       SearchFormat:=False, ReplaceFormat:=False)

                    Try

                        ' HormoniseColName runs only after the date column has been cleaned, and
                        ' any error it raises is ignored.
                        HormoniseColName()

                    Catch ex As Exception

                    End Try

                    Try

                        Globals.ThisAddIn.Application.Range("A1").Select()

                        ' A filter is applied to the data region around A1.
                        Globals.ThisAddIn.Application.Selection.AutoFilter()

                    Catch ex As Exception

                    End Try

                    '------------------ Design Part -----------------------------

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                    Try

                        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select
                        ' Alignment by column: A right, B to C left, D to F right, G left. Each
                        ' selection is first widened to entire columns.
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                        Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C2").Select()
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                        Globals.ThisAddIn.Application.ActiveSheet.Range("D2:F2").Select()
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                        Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select()
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft


                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    Catch ex As Exception

                    End Try

                    '-------------------------- Number-Comma Format -------------------------

                    Try

                        ' Columns F and G hold the debit and credit amounts, filled from grid
                        ' cells 5 and 6, and they get the Comma number style.
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").EntireColumn.Select()
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"

                    Catch ex As Exception

                    End Try

                    '------------------------ first cell select ----------------

                    Try

                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                        Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    Catch ex As Exception

                    End Try

                    '----------- error handling process start -----------------
                    Try
                        ' Rows whose column D cell is blank are deleted. Column D holds the
                        ' voucher type, which is "-" rather than blank when the type text was
                        ' empty. SpecialCells throws when it finds no blank cells, and the Catch
                        ' then leaves the sheet unchanged.
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("D").SpecialCells(Excel.XlCellType.xlCellTypeBlanks).EntireRow.Delete
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                    Catch ex As Exception

                    End Try
                    '-----------------------------------------------------------------------
                    '=======================================================================================================
                    '----------------- Sort data by Date, Voucher Type and Voucher No. -----------------

                    Try

                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                        ' The sort uses date (A), voucher type (D) and voucher number (E), all
                        ' ascending, with row 1 treated as a header. The sheet is looked up by
                        ' LedgerName1, so if no sheet has that name the lookup throws and the
                        ' Catch skips sorting.
                        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Clear()
                        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("A2:A1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
                        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("D2:D1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
                        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("E2:E1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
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
                        ' test_Db.XML, the file loaded when direct parsing failed, is deleted once
                        ' the sheet has been built.
                        If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                            IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                        End If
                    Catch ex As Exception

                    End Try

                End If

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' Called with no arguments, AutoFilter toggles: it switches a filter on where none
                ' exists and off where one is already set on that region.
                Globals.ThisAddIn.Application.Selection.AutoFilter()

            End If

        Next

    End Sub

    '=============================================================================

End Class
