' Exports the Ledger Vouchers report for each ledger in Ary_IncomeReceivedCash4Ledgers over the
' date range picked on the form, keeps the voucher rows whose counter account or ledger is CASH,
' and writes them to a new, formatted worksheet in the active workbook. For each ledger the name
' is escaped into an XML request, and the text returned by Response_TallyRequest is cleaned as a
' string and parsed with XmlDocument. Its sibling elements are then matched by position into rows
' of DGV_LedVch_Summary. The grid is the state shared between the loop and the Excel stage: it is
' cleared once at the start, filled across all ledgers, then copied through the clipboard into the
' sheet. When the grid ends empty, a sheet reading "No Records Found" is written instead and the
' method returns.
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Xml

Partial Public Class Frm_LedgerScrutiny_3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Ledger, RequestXML, Validation, SheetFileName, GFName and LedgerName1 are not declared here,
    ''' so their last values remain after this call returns.
    ''' </summary>
    Private Sub IncomeReceivedCash4LedgerOption()

        ' Alerts stay off so that ActiveSheet.Delete inside the loop removes a sheet without a
        ' confirmation prompt.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        ' DataSource is cleared first because a bound DataGridView does not allow Rows.Clear or
        ' Rows.Add, and rows are added by hand further down. The grid is cleared only once, so
        ' rows from every ledger accumulate in it.
        DGV_LedVch_Summary.DataSource = Nothing
        DGV_LedVch_Summary.Rows.Clear()

        STartProgressBar()
        ' Despite its name, this holds the cleaned response text between its read from TB_XML and
        ' its copy back into TB_XML.
        Dim CurrentFilePath As String

        Dim TB_XML As String = Nothing
        ' RequestXML is set again for each ledger just before Response_TallyRequest, which takes
        ' no arguments, is called.
        RequestXML = Nothing

        For Each i In Ary_IncomeReceivedCash4Ledgers
            ' Ledger is reassigned from each entry, so after the loop it holds the last entry's
            ' value, in decoded form if that ledger produced a row.
            Ledger = i.ToString

            ' Each check below runs in turn, so every listed character found is replaced. Double
            ' quotes are removed rather than escaped. The accented letters become decimal numeric
            ' character references, for example "Â" becomes "&#194;".
            If Ledger.Contains("&") = True Then
                Try
                    ' The ampersand has to be escaped first. The later replacements insert
                    ' entities that begin with "&", and escaping after them would turn "&#194;"
                    ' into "&amp;#194;".
                    Ledger = Ledger.Replace("&", "&amp;")
                Catch ex As Exception
                End Try
            End If
            If Ledger.Contains(Chr(34)) Then
                Try
                    ' For example, a name typed as A"B is requested as AB.
                    Ledger = Ledger.Replace(Chr(34), "")
                Catch ex As Exception
                End Try
            End If
            ' Only the 26 circumflex letters checked here become references; any other non-ASCII
            ' character in the name is sent unchanged.
            If Ledger.Contains("Â") = True Then
                Try
                    Ledger = Ledger.Replace("Â", "&#194;")
                Catch ex As Exception
                End Try
            End If
            If Ledger.Contains("Ĉ") = True Then
                Try
                    Ledger = Ledger.Replace("Ĉ", "&#264;")
                Catch ex As Exception
                End Try
            End If
            If Ledger.Contains("Ê") = True Then
                Try
                    Ledger = Ledger.Replace("Ê", "&#202;")
                Catch ex As Exception
                End Try
            End If
            If Ledger.Contains("Ĝ") = True Then
                Try
                    Ledger = Ledger.Replace("Ĝ", "&#284;")
                Catch ex As Exception
                End Try
            End If
            If Ledger.Contains("Ĥ") = True Then
                Try
                    Ledger = Ledger.Replace("Ĥ", "&#292;")
                Catch ex As Exception
                End Try
            End If
            If Ledger.Contains("Î") = True Then
                Try
                    Ledger = Ledger.Replace("Î", "&#206;")
                Catch ex As Exception
                End Try
            End If
            If Ledger.Contains("Ĵ") = True Then
                Try
                    Ledger = Ledger.Replace("Ĵ", "&#308;")
                Catch ex As Exception
                End Try

            End If
            If Ledger.Contains("Ô") = True Then
                Try
                    Ledger = Ledger.Replace("Ô", "&#212;")
                Catch ex As Exception
                End Try
            End If
            If Ledger.Contains("Ŝ") = True Then
                Try
                    Ledger = Ledger.Replace("Ŝ", "&#348;")
                Catch ex As Exception
                End Try
            End If
            If Ledger.Contains("Û") = True Then
                Try
                    Ledger = Ledger.Replace("Û", "&#219;")
                Catch ex As Exception
                End Try
            End If
            If Ledger.Contains("Ŵ") = True Then
                Try
                    Ledger = Ledger.Replace("Ŵ", "&#372;")
                Catch ex As Exception
                End Try
            End If
            If Ledger.Contains("Ŷ") = True Then
                Try
                    Ledger = Ledger.Replace("Ŷ", "&#374;")
                Catch ex As Exception
                End Try
            End If
            If Ledger.Contains("Ẑ") = True Then
                Try
                    Ledger = Ledger.Replace("Ẑ", "&#7824;")
                Catch ex As Exception
                End Try

            End If
            If Ledger.Contains("â") = True Then
                Try
                    Ledger = Ledger.Replace("â", "&#226;")
                Catch ex As Exception
                End Try
            End If
            If Ledger.Contains("ĉ") = True Then
                Try
                    Ledger = Ledger.Replace("ĉ", "&#265;")
                Catch ex As Exception
                End Try
            End If
            If Ledger.Contains("ê") = True Then
                Try
                    Ledger = Ledger.Replace("ê", "&#234;")
                Catch ex As Exception
                End Try
            End If
            If Ledger.Contains("ĝ") = True Then
                Try
                    Ledger = Ledger.Replace("ĝ", "&#285;")
                Catch ex As Exception
                End Try
            End If
            If Ledger.Contains("ĥ") = True Then
                Try
                    Ledger = Ledger.Replace("ĥ", "&#293;")
                Catch ex As Exception
                End Try
            End If
            If Ledger.Contains("î") = True Then
                Try
                    Ledger = Ledger.Replace("î", "&#238;")
                Catch ex As Exception
                End Try
            End If
            If Ledger.Contains("ĵ") = True Then
                Try
                    Ledger = Ledger.Replace("ĵ", "&#309;")
                Catch ex As Exception
                End Try

            End If
            If Ledger.Contains("ô") = True Then
                Try
                    Ledger = Ledger.Replace("ô", "&#244;")
                Catch ex As Exception
                End Try
            End If
            If Ledger.Contains("ŝ") = True Then
                Try
                    Ledger = Ledger.Replace("ŝ", "&#349;")
                Catch ex As Exception
                End Try
            End If
            If Ledger.Contains("û") = True Then
                Try
                    Ledger = Ledger.Replace("û", "&#251;")
                Catch ex As Exception
                End Try
            End If
            If Ledger.Contains("ŵ") = True Then
                Try
                    Ledger = Ledger.Replace("ŵ", "&#373;")
                Catch ex As Exception
                End Try
            End If
            If Ledger.Contains("ŷ") = True Then
                Try
                    Ledger = Ledger.Replace("ŷ", "&#375;")
                Catch ex As Exception
                End Try
            End If
            If Ledger.Contains("ẑ") = True Then
                Try
                    Ledger = Ledger.Replace("ẑ", "&#7825;")
                Catch ex As Exception
                End Try
            Else
                Ledger = Ledger
            End If
            ' Building the request, the call and the text replacements all sit in one Try, so an
            ' exception from any of them lands in the handler that shows the no-response message.
            Try

                ' The request exports the Ledger Vouchers report for this ledger, modified to set
                ' ExplodeVNum to Yes and ExplodeFlag and ExplodeNarrFlag to No. The name is
                ' inserted raw, which is why it was escaped above. Dates are day/month/year
                ' without zero padding, so the fifth day of the fourth month begins "5/4/".
                RequestXML = "<ENVELOPE>" &
                                "<HEADER>" &
                                    "<VERSION>1</VERSION>" &
                                    "<TALLYREQUEST>Export</TALLYREQUEST>" &
                                    "<TYPE>Data</TYPE>" &
                                    "<ID>Ledger Vouchers</ID>" &
                                "</HEADER>" &
                                "<BODY>" &
                                    "<DESC>" &
                                        "<STATICVARIABLES>" &
                                            "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" &
                                            "<LEDGERNAME>" & Ledger & "</LEDGERNAME>" &
                                        "</STATICVARIABLES>" &
                                        "<TDL>" &
                                            "<TDLMESSAGE>" &
                                                "<REPORT NAME=""Ledger Vouchers"" ISMODIFY=""Yes"">" &
                                                    "<ADD> SET:ExplodeVNum :""Yes""</ADD>" &
                                                    "<ADD> SET: ExplodeFlag :""No""</ADD>" &
                                                    "<ADD> SET: SVFROMDATE :""" & DateAndTime.Day(Dtp_StartDate_Ext.Value) & "/" & Month(Dtp_StartDate_Ext.Value) & "/" & Year(Dtp_StartDate_Ext.Value) & """</ADD>" &
                                                    "<ADD> SET: SVTODATE :""" & DateAndTime.Day(Dtp_EndDate_Ext.Value) & "/" & Month(Dtp_EndDate_Ext.Value) & "/" & Year(Dtp_EndDate_Ext.Value) & """</ADD>" &
                                                    "<ADD> SET:ExplodeNarrFlag :""No""</ADD>" &
                                                "</REPORT>" &
                                            "</TDLMESSAGE>" &
                                        "</TDL>" &
                                    "</DESC>" &
                                "</BODY>" &
                             "</ENVELOPE>"
                TB_XML = Nothing
                ' A Nothing response ends in the outer handler either way: an entity branch below
                ' swallows its own Replace errors, but the unguarded Else Replace or the Contains
                ' check after the If then throws.
                TB_XML = Response_TallyRequest()

                ' The branch is chosen by the entity left in Ledger. Every "?" and U+FFFD in the
                ' whole response, not only in the ledger name, becomes that one character. A
                ' ledger with no listed entity, including one escaped as "&amp;", loses every "?"
                ' in its response instead.
                If Ledger.Contains("&#194;") Then
                    Try
                        ' Only the first entity found, in the order of these tests, picks the
                        ' character. A name holding both "Â" and "ê" has every "?" restored as
                        ' "Â".
                        TB_XML = TB_XML.Replace("?", "Â")
                    Catch ex As Exception
                    End Try
                    Try
                        TB_XML = TB_XML.Replace("�", "Â")
                    Catch ex As Exception
                    End Try

                ElseIf Ledger.Contains("&#264;") Then
                    Try
                        TB_XML = TB_XML.Replace("?", "Ĉ")
                    Catch ex As Exception
                    End Try
                    Try
                        TB_XML = TB_XML.Replace("�", "Ĉ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#202;") Then
                    Try
                        TB_XML = TB_XML.Replace("?", "Ê")
                    Catch ex As Exception
                    End Try
                    Try
                        TB_XML = TB_XML.Replace("�", "Ê")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#284;") Then
                    Try
                        TB_XML = TB_XML.Replace("?", "Ĝ")
                    Catch ex As Exception
                    End Try
                    Try
                        TB_XML = TB_XML.Replace("�", "Ĝ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#292;") Then
                    Try
                        TB_XML = TB_XML.Replace("?", "Ĥ")
                    Catch ex As Exception
                    End Try
                    Try
                        TB_XML = TB_XML.Replace("�", "Ĥ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#206;") Then
                    Try
                        TB_XML = TB_XML.Replace("?", "Î")
                    Catch ex As Exception
                    End Try
                    Try
                        TB_XML = TB_XML.Replace("�", "Î")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#308;") Then
                    Try
                        TB_XML = TB_XML.Replace("?", "Ĵ")
                    Catch ex As Exception
                    End Try

                    Try
                        TB_XML = TB_XML.Replace("�", "Ĵ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#212;") Then
                    Try
                        TB_XML = TB_XML.Replace("?", "Ô")
                    Catch ex As Exception
                    End Try
                    Try
                        TB_XML = TB_XML.Replace("�", "Ô")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#348;") Then
                    Try
                        TB_XML = TB_XML.Replace("?", "Ŝ")
                    Catch ex As Exception
                    End Try
                    Try
                        TB_XML = TB_XML.Replace("�", "Ŝ")
                    Catch ex As Exception
                    End Try

                ElseIf Ledger.Contains("&#219;") Then
                    Try
                        TB_XML = TB_XML.Replace("?", "Û")
                    Catch ex As Exception
                    End Try
                    Try
                        TB_XML = TB_XML.Replace("�", "Û")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#372;") Then
                    Try
                        TB_XML = TB_XML.Replace("?", "Ŵ")
                    Catch ex As Exception
                    End Try
                    Try
                        TB_XML = TB_XML.Replace("�", "Ŵ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#374;") Then
                    Try
                        TB_XML = TB_XML.Replace("?", "Ŷ")
                    Catch ex As Exception
                    End Try
                    Try
                        TB_XML = TB_XML.Replace("�", "Ŷ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#7824;") Then
                    Try
                        TB_XML = TB_XML.Replace("?", "Ẑ")
                    Catch ex As Exception
                    End Try
                    Try
                        TB_XML = TB_XML.Replace("�", "Ẑ")
                    Catch ex As Exception
                    End Try

                ElseIf Ledger.Contains("&#226;") Then
                    Try
                        TB_XML = TB_XML.Replace("?", "â")
                    Catch ex As Exception
                    End Try
                    Try
                        TB_XML = TB_XML.Replace("�", "â")
                    Catch ex As Exception
                    End Try

                ElseIf Ledger.Contains("&#265;") Then
                    Try
                        TB_XML = TB_XML.Replace("?", "ĉ")
                    Catch ex As Exception
                    End Try
                    Try
                        TB_XML = TB_XML.Replace("�", "ĉ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#234;") Then
                    Try
                        TB_XML = TB_XML.Replace("?", "ê")
                    Catch ex As Exception
                    End Try
                    Try
                        TB_XML = TB_XML.Replace("�", "ê")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#285;") Then
                    Try
                        TB_XML = TB_XML.Replace("?", "ĝ")
                    Catch ex As Exception
                    End Try
                    Try
                        TB_XML = TB_XML.Replace("�", "ĝ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#293;") Then
                    Try
                        TB_XML = TB_XML.Replace("?", "ĥ")
                    Catch ex As Exception
                    End Try
                    Try
                        TB_XML = TB_XML.Replace("�", "ĥ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#238;") Then
                    Try
                        TB_XML = TB_XML.Replace("?", "î")
                    Catch ex As Exception
                    End Try
                    Try
                        TB_XML = TB_XML.Replace("�", "î")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#309;") Then
                    Try
                        TB_XML = TB_XML.Replace("?", "ĵ")
                    Catch ex As Exception
                    End Try

                    Try
                        TB_XML = TB_XML.Replace("�", "ĵ")
                    Catch ex As Exception
                    End Try

                ElseIf Ledger.Contains("&#244;") Then
                    Try
                        TB_XML = TB_XML.Replace("?", "ô")
                    Catch ex As Exception
                    End Try
                    Try
                        TB_XML = TB_XML.Replace("�", "ô")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#349;") Then
                    Try
                        TB_XML = TB_XML.Replace("?", "ŝ")
                    Catch ex As Exception
                    End Try
                    Try
                        TB_XML = TB_XML.Replace("�", "ŝ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#251;") Then
                    Try
                        TB_XML = TB_XML.Replace("?", "û")
                    Catch ex As Exception
                    End Try
                    Try
                        TB_XML = TB_XML.Replace("�", "û")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#373;") Then
                    Try
                        TB_XML = TB_XML.Replace("?", "ŵ")
                    Catch ex As Exception
                    End Try
                    Try
                        TB_XML = TB_XML.Replace("�", "ŵ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#375;") Then
                    Try
                        TB_XML = TB_XML.Replace("?", "ŷ")
                    Catch ex As Exception
                    End Try
                    Try
                        TB_XML = TB_XML.Replace("�", "ŷ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#7825;") Then
                    Try
                        TB_XML = TB_XML.Replace("?", "ẑ")
                    Catch ex As Exception
                    End Try
                    Try
                        TB_XML = TB_XML.Replace("�", "ẑ")
                    Catch ex As Exception
                    End Try

                Else
                    TB_XML = TB_XML.Replace("?", "")
                End If

                ' An empty envelope means the report had nothing for this ledger. Validation
                ' becomes "Yes" and the ledger is skipped before any sheet is added or any element
                ' is read.
                If TB_XML.Contains("<ENVELOPE></ENVELOPE>") Then
                    Validation = "Yes"
                    Continue For
                Else
                    Validation = "No"
                End If
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                ' After this message the loop skips this ledger and goes on to the next one.
                Call EndProgressBar()
                ' ScreenUpdating is not set back to False afterwards, so any later ledgers and the
                ' sheet output run with screen updating on.
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("No response received from Tally", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                EndProgressBar()
                Continue For
            End Try

            Try
                HttpReplace()
            Catch ex As Exception
            End Try

            CurrentFilePath = Nothing
            CurrentFilePath = RTxt_XML.Text

            ' From here until it is copied back into TB_XML, the response text is carried in
            ' CurrentFilePath.
            CurrentFilePath = TB_XML

            ' Clipboard.SetText throws when the text is null or empty, so an empty response is not
            ' put there.
            If Not String.IsNullOrEmpty(CurrentFilePath) Then Clipboard.SetText(CurrentFilePath)

            ' Passing the first argument inserts the new sheet before the active one and makes it
            ' active. It is still the active sheet when ActiveSheet.Delete below removes it again.
            Dim oSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Try
                Try
                    ' CR and LF each become one space, so a CR LF pair becomes two spaces. The
                    ' response turns into one line whose indentation survives as runs of spaces,
                    ' and the six-space pattern below depends on this.
                    CurrentFilePath = CurrentFilePath.Replace(vbCr, " ")
                Catch ex As Exception
                End Try
                Try
                    CurrentFilePath = CurrentFilePath.Replace(vbLf, " ")
                Catch ex As Exception
                End Try
                ' With empty date elements removed, the date list read later holds only dated
                ' entries, and its count bounds the row loop. If the response is Nothing, this
                ' Contains throws and the outer catch skips the remaining edits.
                If CurrentFilePath.Contains("<DSPVCHDATE></DSPVCHDATE>") Then
                    CurrentFilePath = CurrentFilePath.Replace("<DSPVCHDATE></DSPVCHDATE>", "")
                End If
                If CurrentFilePath.Contains("</DSPVCHCRAMT>") Then
                    CurrentFilePath = CurrentFilePath.Replace("</DSPVCHCRAMT>", "</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>")
                End If
                ' The empty element inserted above is taken out again wherever a real
                ' VCHLEDNARREXPLOSION follows after exactly six spaces, so such a voucher keeps
                ' only its own. Any other spacing leaves both elements in place.
                If CurrentFilePath.Contains("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>") Then
                    CurrentFilePath = CurrentFilePath.Replace("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>", "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>")
                End If
            Catch ex As Exception
            End Try

            TB_XML = CurrentFilePath
            Try
                ' Every double quote in the response is stripped, attribute quotes included. Trim
                ' then removes the spaces left at either end by the line-break replacement.
                TB_XML = TB_XML.Replace(Chr(34), "").Trim
            Catch ex As Exception
            End Try

            Try
                Clipboard.Clear()
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ActiveSheet.Delete
            Catch ex As Exception
            End Try

            EndProgressBar()

            ' Ledger still holds its escaped form here, so a name with "&" is shown as "&amp;" in
            ' the progress message.
            WINCER_PF.processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")
            ' In VB, comparing a String with Nothing using = treats Nothing as an empty string, so
            ' an empty response also takes this branch and skips the regex.
            If TB_XML = Nothing Then
                EndProgressBar()
            Else

                Try
                    Dim input As String = TB_XML
                    ' This strips encoded CR, LF and &quot; references, so those characters
                    ' disappear from voucher text. It runs after literal quotes were already
                    ' removed.
                    Dim rgx As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    Dim result As String = rgx.Replace(input, "")
                    TB_XML = result
                Catch ex As Exception
                End Try
            End If

            Try
                ' Chr(5) is a control character that XML 1.0 does not allow and XmlDocument
                ' rejects on load, so it is turned into a space before parsing.
                TB_XML = TB_XML.Replace(Chr(5), " ")
            Catch ex As Exception
            End Try

            Try
                Dim Xdoc As New XmlDocument
                Try
                    ' Parsing first tries the cleaned text directly. On any parse error,
                    ' GetNewXMLFile is given the same text and the document is loaded from the
                    ' fixed test_Db.XML path under pfFolderPath instead. If that load also fails,
                    ' the exception reaches the outer catch and this ledger adds no rows.
                    Xdoc.Load(New StringReader(TB_XML))
                Catch ex As Exception
                    GetNewXMLFile(TB_XML)
                    Xdoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try
                Try
                    TB_XML = TB_XML.Replace("&amp:", "&")
                Catch ex As Exception
                End Try

                Dim RoBxNodeList As XmlNodeList

                ' There is one list per output column. Rows are rebuilt later by pairing the nth
                ' entry of each list, so the lists have to stay in step with the date list.
                Dim VchDate As String = Nothing
                Dim VchDate_Ary As New ArrayList
                Dim VchLedAcct As String = Nothing
                Dim VchLedAcct_Ary As New ArrayList
                Dim VchType As String = Nothing
                Dim VchType_Ary As New ArrayList
                Dim VchNo As String = Nothing
                Dim VchNo_Ary As New ArrayList
                Dim VchDrAmt As String = Nothing
                Dim VchDrAmt_Ary As New ArrayList
                Dim VchCrAmt As String = Nothing
                Dim VchCrAmt_Ary As New ArrayList

                ' The absolute path selects the root only when it is named ENVELOPE, so the loop
                ' runs at most once. Each SelectNodes below takes direct children of that root in
                ' document order, treating the response as a flat run of sibling elements per
                ' voucher.
                RoBxNodeList = Xdoc.DocumentElement.SelectNodes("/ENVELOPE")

                For Each N As XmlNode In RoBxNodeList

                    Dim IntI As Integer = 0

                    Dim VchDate_Std As XmlNodeList
                    VchDate_Std = N.SelectNodes("DSPVCHDATE")
                    For Each n1 As XmlNode In VchDate_Std
                        Try
                            VchDate = n1.InnerText
                            ' The date is kept as the text "CDate('...')". In the finished sheet,
                            ' Excel's Replace removes "CDate('" and "')" from column A again,
                            ' leaving the bare date text.
                            VchDate = "CDate('" & VchDate & "')"
                            VchDate_Ary.Add(VchDate)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim Vchgrp As XmlNodeList
                    Vchgrp = N.SelectNodes("DSPVCHLEDACCOUNT")
                    For Each n1 As XmlNode In Vchgrp
                        Try
                            VchLedAcct = n1.InnerText
                            VchLedAcct_Ary.Add(VchLedAcct)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim VchType_Std As XmlNodeList
                    VchType_Std = N.SelectNodes("DSPVCHTYPE")
                    For Each n1 As XmlNode In VchType_Std
                        Try
                            If n1.InnerText <> "" Then
                                VchType = n1.InnerText
                            Else
                                ' An empty voucher type is stored as "-" so that the entry still
                                ' takes its place in the list.
                                VchType = "-"
                            End If
                            VchType_Ary.Add(VchType)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim VchItemName As XmlNodeList
                    VchItemName = N.SelectNodes("DSPEXPLVCHNUMBER")
                    For Each n1 As XmlNode In VchItemName
                        Try
                            If n1.InnerText <> "" Then
                                VchNo = n1.InnerText
                                ' Six leading characters are cut, then the trimmed text loses its
                                ' last character: "ABCDEF 45)" gives " 45)" and then "45". Text of
                                ' six characters or fewer makes Remove throw, the catch skips the
                                ' Add, and this list then falls behind the date list.
                                VchNo = VchNo.Remove(0, 6)
                                VchNo = VchNo.Trim.Remove(VchNo.Trim.Length - 1)
                            Else
                                VchNo = "-"
                            End If
                            VchNo_Ary.Add(VchNo)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim DrAmt As XmlNodeList
                    DrAmt = N.SelectNodes("DSPVCHDRAMT")
                    For Each n1 As XmlNode In DrAmt
                        Try
                            VchDrAmt = n1.InnerText
                            ' Every minus sign is removed, so "-1500.00" is stored as "1500.00".
                            ' Credit amounts below are kept as received.
                            VchDrAmt = VchDrAmt.Replace("-", "")
                            VchDrAmt_Ary.Add(VchDrAmt)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim VchCrAmount As XmlNodeList
                    VchCrAmount = N.SelectNodes("DSPVCHCRAMT")
                    For Each n1 As XmlNode In VchCrAmount
                        Try
                            VchCrAmt = n1.InnerText
                            VchCrAmt_Ary.Add(VchCrAmt)
                        Catch ex As Exception
                        End Try
                    Next

                    ' Rows are driven by the date count. A shorter account list makes
                    ' VchLedAcct_Ary(IntJ) throw into the outer catch, ending this ledger's rows.
                    ' A shorter list for a later column only leaves that one cell empty through
                    ' its own catch.
                    For IntJ As Integer = 0 To VchDate_Std.Count - 1
                        Dim acc As String = VchLedAcct_Ary(IntJ).ToString
                        ' Because the test uses And, a row is skipped only when neither the
                        ' counter account nor the ledger itself is "cash" in any letter case. For
                        ' a ledger named Cash, every voucher row is kept.
                        If LCase(acc) <> LCase("CASH") And LCase(Ledger) <> LCase("CASH") Then
                            Continue For
                        End If

                        DGV_LedVch_Summary.Rows.Add()
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(0).Value = VchDate_Ary(IntJ)
                        Catch ex As Exception
                        End Try
                        Try
                            ' Character references such as "&amp;" and "&#194;" are turned back for display.
                            Ledger = System.Net.WebUtility.HtmlDecode(Ledger)
                            ' Ledger itself is overwritten here; the next ledger reloads it from
                            ' the array at the top of the loop.
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(1).Value = Ledger
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(2).Value = VchLedAcct_Ary(IntJ)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(3).Value = VchType_Ary(IntJ)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(4).Value = VchNo_Ary(IntJ)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(5).Value = VchDrAmt_Ary(IntJ)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(6).Value = VchCrAmt_Ary(IntJ)
                        Catch ex As Exception
                        End Try
                    Next
                Next

            Catch ex As Exception
                ' A parse failure or an account-list index failure ends this ledger here, and any
                ' rows already added for it stay in the grid.
                EndProgressBar()
            End Try
        Next

        GFName = "IncomeReceivedCash"

        ' With no rows, the sheet is named, marked as empty, and the method returns before the
        ' formatting below. Exit Sub sits inside the Try, so an error before it falls through to
        ' the code after this If.
        If DGV_LedVch_Summary.RowCount = 0 Then

            Try
                Dim oSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim sheetName = "IncomeReceivedCash"
                Try
                    ' ListOfSheetNames is given the base name and its result becomes the sheet
                    ' name. If naming fails, the sheet keeps the name Excel gave it.
                    SheetFileName = ListOfSheetNames(sheetName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
                Catch
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                Globals.ThisAddIn.Application.Selection.ClearContents()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "No Records Found"
                ' Selection is still the whole-sheet range chosen above, so bold is applied to
                ' every cell, A1 included.
                Globals.ThisAddIn.Application.Selection.Font.Bold = True
                Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Exit Sub
            Catch ex As Exception
            End Try
        Else

            ' Validation is reset whenever rows exist, so any empty envelope seen in the loop does
            ' not send a filled sheet down the zero-row branch at the end.
            Validation = "No"
            Dim oSheet1 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim sheetName1 = "IncomeReceivedCash"
            Try
                SheetFileName = ListOfSheetNames(sheetName1)
                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
            Catch ex As Exception
            End Try
            Try
                Delimiters()
            Catch ex As Exception
            End Try
            Dim d = 0
            For d = 0 To DGV_LedVch_Summary.Columns.Count - 1
                ' Row 1 takes the grid's header texts, with grid column d going to sheet column d
                ' + 1 because Excel cells are 1-based.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, d + 1) = DGV_LedVch_Summary.Columns(d).HeaderText.ToString
            Next
            Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            With xlWorkSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True

                'Copy into excel addin
                DGV_LedVch_Summary.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_LedVch_Summary.SelectAll()
                ' The selected cells come back as tab-separated Unicode text without headers,
                ' which Paste spreads across columns starting at A2.
                Dim copyContents As String = TryCast(DGV_LedVch_Summary.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(copyContents, TextDataFormat.UnicodeText)
                ' The target ends at row RowCount + 1 because row 1 holds the headers; for
                ' example, 120 grid rows fill rows 2 to 121.
                .Range("A2" & ":" & ConvertToLetter(DGV_LedVch_Summary.ColumnCount) & DGV_LedVch_Summary.RowCount + 1, misValue).Select()
                .Paste()
                Clipboard.Clear()
            End With
            releaseObject1(xlWorkSheet)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            ' Selecting row 2 before setting FreezePanes freezes everything above it, so the
            ' header row stays in view while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            ' Each used column wider than 80 characters after autofit is capped at 80 and set to
            ' wrap, so long text grows in height instead of width.
            For i As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select
            Next
        End If

        FreezeHeaderRow()
        ' This branch is reached with zero rows only when the "No Records Found" block threw
        ' before its Exit Sub. A filled grid reset Validation to "No" and takes the Else.
        If DGV_LedVch_Summary.RowCount = 0 Or Validation = "Yes" Then
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select
                Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, _
                                 SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False _
                                 , ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, _
                                 SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False _
                                 , ReplaceFormat:=False)
            Catch ex As Exception
            End Try
        Else
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select
            ' These two Replace calls strip the date wrapper and run before sorting, so column A
            ' is sorted on the bare date text.
            Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, _
                                 SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False _
                                 , ReplaceFormat:=False)
            Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, _
                                 SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False _
                                 , ReplaceFormat:=False)
            Try
                HormoniseColName()
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                ' AutoFilter on A1 applies to the contiguous block around it, which is the header
                ' row and the pasted data.
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception
            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                ' Columns follow the grid order: A date, B ledger, C account, D type, E voucher
                ' number, F debit, G credit. A and D to F are right-aligned; B, C and G are
                ' left-aligned.
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Range("D2:F2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").EntireColumn.Select()
                ' The Comma number style goes on F and G, the debit and credit columns.
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                ' The header row is left-aligned last, overriding the centring set on it earlier
                ' and the column alignments just applied.
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception
            End Try
            Try
                ' Rows with a blank voucher type in D are deleted. Empty types were stored as "-",
                ' so only cells the grid never filled are blank. SpecialCells raises an error when
                ' no blank cell exists, and the catch absorbs it.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("D").SpecialCells(Excel.XlCellType.xlCellTypeBlanks).EntireRow.Delete
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception
            End Try
            'Sorting
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' The sort is defined on the worksheet named by LedgerName1, with keys taken
                ' through Application.Range from the active sheet's columns A, D and E: date
                ' first, then voucher type, then voucher number, all ascending. If no sheet has
                ' that name, the call throws and the rows stay unsorted.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Clear()
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("A2:A1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues, _
                                Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("D2:D1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues, _
                                         Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("E2:E1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues, _
                                         Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
                With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort
                    .SetRange(Globals.ThisAddIn.Application.Range("A1:XFD1048576"))
                    ' Header = xlYes keeps row 1 in place while the data rows below it are sorted.
                    .Header = Excel.XlYesNoGuess.xlYes
                    .MatchCase = False
                    .Orientation = Excel.Constants.xlBoth
                    .SortMethod = Excel.XlSortMethod.xlPinYin
                    .Apply()
                End With
            Catch ex As Exception
            End Try
            Try
                ' The file at this path, loaded when direct parsing failed, is deleted only in
                ' this branch, so a run that ends without rows leaves it in place.
                If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try
        End If
    End Sub

End Class
