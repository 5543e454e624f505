' Builds a payments summary sheet in the active Excel workbook from ledger voucher exports. For
' each name in Ary_RcptPymtsCashBankLedgers, the method escapes the name and builds an XML export
' request in RequestXML. It gets the reply through GlobalVariable1.Response_TallyRequest, repairs
' and cleans the reply text, parses it with XmlDocument and appends the "Jrnl" vouchers as rows of
' DGV_LedVch_Summary. After the loop the grid is pasted into a new sheet through the clipboard.
' That sheet is then formatted and sorted, filtered so only rows with a debit amount remain, and
' its credit column is removed. The steps share state through form fields (Ledger, RequestXML,
' Validation, SheetFileName), the clipboard and the active sheet, so each Excel step relies on the
' sheet that the step before left active.
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Xml
Imports WINCER_PF
Imports ExcelX = Microsoft.Office.Interop.Excel

Partial Public Class Frm_LedgerScrutiny_3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' For each cash or bank ledger, requests its vouchers for the chosen date range and gathers
    ''' the "Jrnl" entries into DGV_LedVch_Summary. It then writes them to a new sheet, formats and
    ''' sorts it, and keeps only rows with a debit amount.
    ''' </summary>
    Private Sub PaymentsCashBankTransactions4LedgerOption()
        ' Left off for the whole run so the per-ledger sheet adds and the formatting do not
        ' redraw.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' Alerts stay off so that deleting each ledger's temporary sheet, and later deleting rows
        ' and column G, does not stop for a confirmation dialog.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' Rows.Clear throws on a data-bound grid, so the binding is dropped first.
        DGV_LedVch_Summary.DataSource = (Nothing)
        DGV_LedVch_Summary.Rows.Clear()
        ' STartProgressBar is called once, before the loop. EndProgressBar is called on every pass
        ' that reaches the clean-up step and again in the failure paths, and the loop never starts
        ' the bar again.
        GlobalVariable1.STartProgressBar()
        Dim ResponseXML_String As String = Nothing
        ' RequestXML is a field, not a local. It is cleared here and rebuilt for each ledger
        ' before the reply is requested.
        RequestXML = Nothing
        ' Each entry is turned into text with ToString, and each entry gets one request, one
        ' temporary sheet and one parse. An empty list leaves the grid empty and leads to the "No
        ' Records Found" sheet.
        For Each Ledgers2 In Ary_RcptPymtsCashBankLedgers
            ' Ledger is a class field overwritten at the start of every pass. After the loop it
            ' holds the last ledger's name: decoded if that ledger produced a Jrnl row, still
            ' escaped otherwise.
            Ledger = Ledgers2.ToString
            ' Each check below runs in turn, so every listed character found is replaced.
            If Ledger.Contains("&") Then
                Try
                    ' The ampersand is escaped before any other character. If it came later, the
                    ' "&" inside entities such as "&#194;" would become "&amp;#194;". A name "Cash
                    ' & Bank" goes into the request as "Cash &amp; Bank".
                    Ledger = Ledger.Replace("&", "&amp;")
                Catch ex As Exception
                End Try
            End If
            If Ledger.Contains("""") Then
                Try
                    ' Double quotes are escaped as "&quot;".
                    Ledger = Ledger.Replace("""", "&quot;")
                Catch ex As Exception
                End Try
            End If
            ' From here each accented letter is replaced by a decimal character reference, so the
            ' name travels as plain ASCII inside LEDGERNAME. "Â" is code point 194 and becomes
            ' "&#194;". The capitals come first, then the lower-case letters from "â" on.
            If Ledger.Contains("Â") Then
                Try
                    Ledger = Ledger.Replace("Â", "&#194;")
                Catch ex As Exception
                End Try
            End If
            ' Letters outside the Latin-1 range use the same form with a larger number. "Ĉ" is
            ' code point 264, and further down "Ẑ" is 7824.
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
            ' The lower-case set mirrors the capitals above, each code point being either 32 or 1
            ' above its capital. "â" is 226 against 194 for "Â", and "ĉ" is 265 against 264 for
            ' "Ĉ".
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
            ' This Try covers building the envelope, requesting the reply and the character
            ' fix-up. The envelope asks for the "Ledger Vouchers" report as XML for the escaped
            ' name. Its TDL block modifies that report with ADD SET lines carrying the two dates
            ' and three Yes/No settings.
            Try
                ' Dates go out as day/month/year without zero padding. A start on the 5th of April
                ' is sent as 5/4/ followed by the year.
                RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST>" & _
                            "<TYPE>Data</TYPE><ID>Ledger Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES>" & _
                            "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><LEDGERNAME>" & Ledger & "</LEDGERNAME>" & _
                        "</STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Ledger Vouchers"" ISMODIFY=""Yes"">" & _
                            "<ADD> SET:ExplodeVNum :""Yes""</ADD><ADD> SET: ExplodeFlag :""No""</ADD>" & _
                                    "<ADD> SET: SVFROMDATE :""" & Dtp_StartDate_Ext.Value.Day & "/" & Dtp_StartDate_Ext.Value.Month & "/" & Dtp_StartDate_Ext.Value.Year & """</ADD>" & _
                                    "<ADD> SET: SVTODATE :""" & Dtp_EndDate_Ext.Value.Day & "/" & Dtp_EndDate_Ext.Value.Month & "/" & Dtp_EndDate_Ext.Value.Year & """</ADD>" & _
                            "<ADD> SET:ExplodeNarrFlag :""No""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"

                ' The reply variable is cleared first so text from the previous ledger cannot
                ' survive if the call assigns nothing. A Nothing reply makes the first unguarded
                ' string call on it throw, and that throw lands in the Catch below.
                ResponseXML_String = Nothing
                ' The call takes no argument. RequestXML is assigned just above it.
                ResponseXML_String = GlobalVariable1.Response_TallyRequest

                ' The response fix-up is keyed on the entity that was written into Ledger above.
                ' Every "?" and U+FFFD in the whole reply becomes that one character, not only
                ' those inside the ledger name.
                If Ledger.Contains("&#194;") Then
                    Try
                        ResponseXML_String = ResponseXML_String.Replace("?", "Â")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXML_String = ResponseXML_String.Replace("�", "Â")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#264;") Then
                    ' The ElseIf chain stops at the first match in this order. A name containing
                    ' both "Â" and "ê" takes only the "Â" branch above, so every "?" in its reply
                    ' becomes "Â".
                    Try
                        ResponseXML_String = ResponseXML_String.Replace("?", "Ĉ")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXML_String = ResponseXML_String.Replace("�", "Ĉ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#202;") Then
                    Try
                        ResponseXML_String = ResponseXML_String.Replace("?", "Ê")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXML_String = ResponseXML_String.Replace("�", "Ê")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#284;") Then
                    Try
                        ResponseXML_String = ResponseXML_String.Replace("?", "Ĝ")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXML_String = ResponseXML_String.Replace("�", "Ĝ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#292;") Then
                    Try
                        ResponseXML_String = ResponseXML_String.Replace("?", "Ĥ")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXML_String = ResponseXML_String.Replace("�", "Ĥ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#206;") Then
                    Try
                        ResponseXML_String = ResponseXML_String.Replace("?", "Î")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXML_String = ResponseXML_String.Replace("�", "Î")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#308;") Then
                    Try
                        ResponseXML_String = ResponseXML_String.Replace("?", "Ĵ")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXML_String = ResponseXML_String.Replace("�", "Ĵ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#212;") Then
                    Try
                        ResponseXML_String = ResponseXML_String.Replace("?", "Ô")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXML_String = ResponseXML_String.Replace("�", "Ô")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#348;") Then
                    Try
                        ResponseXML_String = ResponseXML_String.Replace("?", "Ŝ")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXML_String = ResponseXML_String.Replace("�", "Ŝ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#219;") Then
                    Try
                        ResponseXML_String = ResponseXML_String.Replace("?", "Û")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXML_String = ResponseXML_String.Replace("�", "Û")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#372;") Then
                    Try
                        ResponseXML_String = ResponseXML_String.Replace("?", "Ŵ")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXML_String = ResponseXML_String.Replace("�", "Ŵ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#374;") Then
                    Try
                        ResponseXML_String = ResponseXML_String.Replace("?", "Ŷ")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXML_String = ResponseXML_String.Replace("�", "Ŷ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#7824;") Then
                    Try
                        ResponseXML_String = ResponseXML_String.Replace("?", "Ẑ")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXML_String = ResponseXML_String.Replace("�", "Ẑ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#226;") Then
                    Try
                        ResponseXML_String = ResponseXML_String.Replace("?", "â")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXML_String = ResponseXML_String.Replace("�", "â")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#265;") Then
                    Try
                        ResponseXML_String = ResponseXML_String.Replace("?", "ĉ")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXML_String = ResponseXML_String.Replace("�", "ĉ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#234;") Then
                    Try
                        ResponseXML_String = ResponseXML_String.Replace("?", "ê")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXML_String = ResponseXML_String.Replace("�", "ê")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#285;") Then
                    Try
                        ResponseXML_String = ResponseXML_String.Replace("?", "ĝ")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXML_String = ResponseXML_String.Replace("�", "ĝ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#293;") Then
                    Try
                        ResponseXML_String = ResponseXML_String.Replace("?", "ĥ")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXML_String = ResponseXML_String.Replace("�", "ĥ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#238;") Then
                    Try
                        ResponseXML_String = ResponseXML_String.Replace("?", "î")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXML_String = ResponseXML_String.Replace("�", "î")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#309;") Then
                    Try
                        ResponseXML_String = ResponseXML_String.Replace("?", "ĵ")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXML_String = ResponseXML_String.Replace("�", "ĵ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#244;") Then
                    Try
                        ResponseXML_String = ResponseXML_String.Replace("?", "ô")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXML_String = ResponseXML_String.Replace("�", "ô")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#349;") Then
                    Try
                        ResponseXML_String = ResponseXML_String.Replace("?", "ŝ")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXML_String = ResponseXML_String.Replace("�", "ŝ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#251;") Then
                    Try
                        ResponseXML_String = ResponseXML_String.Replace("?", "û")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXML_String = ResponseXML_String.Replace("�", "û")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#373;") Then
                    Try
                        ResponseXML_String = ResponseXML_String.Replace("?", "ŵ")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXML_String = ResponseXML_String.Replace("�", "ŵ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#375;") Then
                    Try
                        ResponseXML_String = ResponseXML_String.Replace("?", "ŷ")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXML_String = ResponseXML_String.Replace("�", "ŷ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#7825;") Then
                    Try
                        ResponseXML_String = ResponseXML_String.Replace("?", "ẑ")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXML_String = ResponseXML_String.Replace("�", "ẑ")
                    Catch ex As Exception

                    End Try
                Else
                    ' When the name had no accented character, including when only "&" was
                    ' escaped, every "?" in the reply is deleted.
                    ResponseXML_String = ResponseXML_String.Replace("?", "")
                End If
                ' An empty envelope means nothing came back for this ledger. The loop moves to the
                ' next ledger with Validation set to "Yes", and Validation keeps the value from
                ' the last ledger that got this far.
                If ResponseXML_String.Contains("<ENVELOPE></ENVELOPE>") Then

                    Validation = "Yes"
                    Continue For
                Else
                    Validation = "No"
                    Try
                        ' HttpReplace takes no argument. It is called here inside the Else and
                        ' again right after this Try block, so a ledger with a non-empty reply
                        ' passes through it twice.
                        GlobalVariable1.HttpReplace()
                    Catch ex As Exception

                    End Try
                End If
            Catch ex As Exception
                ' A failure anywhere in the request step shows the message once for this ledger
                ' and goes on to the next one.
                GlobalVariable1.EndProgressBar()
                ' ScreenUpdating is turned back on only on this failure path, and it stays on for
                ' the ledgers processed after it.
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("No response received from Tally", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                GlobalVariable1.EndProgressBar()
                Continue For
            End Try
            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception
            End Try
            Dim RTxt_Xml_Str As String = Nothing
            RTxt_Xml_Str = RTxt_XML.Text
            RTxt_Xml_Str = ResponseXML_String

            ' Clipboard.SetText throws on an empty string, hence the check. The reply stays on the
            ' clipboard until it is cleared later in this same pass, replacing whatever the user
            ' had copied.
            If Not String.IsNullOrEmpty(RTxt_Xml_Str) Then Clipboard.SetText(RTxt_Xml_Str)

            Dim xlWorkSheetNew As Object
            ' A new sheet is inserted after the active one and becomes active. It is the sheet
            ' removed by ActiveSheet.Delete later in this pass, so every ledger that gets a reply
            ' adds and then drops one sheet.
            xlWorkSheetNew = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

            Try
                Try
                    ' CR and LF become spaces before the literal tag matches below. Line breaks
                    ' between tags would otherwise stop them from matching.
                    RTxt_Xml_Str = RTxt_Xml_Str.Replace(Chr(013), " ")
                Catch ex As Exception

                End Try
                Try
                    RTxt_Xml_Str = RTxt_Xml_Str.Replace(Chr(010), " ")
                Catch ex As Exception

                End Try
                ' Empty date elements are removed outright. Such a voucher then adds nothing to
                ' the date list or to it_.Count, which sets how many rows are read below, while
                ' its other fields are still listed.
                If RTxt_Xml_Str.Contains("<DSPVCHDATE></DSPVCHDATE>") Then
                    RTxt_Xml_Str = RTxt_Xml_Str.Replace("<DSPVCHDATE></DSPVCHDATE>", "")
                End If
                If RTxt_Xml_Str.Contains("</DSPVCHCRAMT>") Then
                    ' Puts an empty narration element after every credit amount, so each voucher
                    ' carries one whether or not the reply had it.
                    RTxt_Xml_Str = RTxt_Xml_Str.Replace("</DSPVCHCRAMT>", "</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>")
                End If
                ' Takes the added element back out where a real narration already follows. The
                ' match is literal and needs exactly six spaces between the tags. Any other gap
                ' leaves both elements in place.
                If RTxt_Xml_Str.Contains("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>") Then
                    RTxt_Xml_Str = RTxt_Xml_Str.Replace("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>", "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>")
                End If
            Catch ex As Exception

            End Try

            ' From here the cleaned text is what the rest of the pass works on.
            ResponseXML_String = RTxt_Xml_Str

            Try
                ' Every double quote is deleted, including any around attribute values. A reply
                ' that carried quoted attributes no longer parses as XML here and takes the file
                ' fallback in the load step below.
                ResponseXML_String = ResponseXML_String.Replace("""", "").Trim()
            Catch ex As Exception

            End Try
            Try
                ' Clears the reply that was copied before the temporary sheet was added.
                System.Windows.Forms.Clipboard.Clear()
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' DisplayAlerts is set off again just before the delete, so Excel does not ask to
                ' confirm removing the sheet added earlier in this pass. A failed delete is
                ' ignored.
                Globals.ThisAddIn.Application.ActiveSheet.Delete()
            Catch ex As Exception

            End Try
            GlobalVariable1.EndProgressBar()
            ' Ledger still holds the escaped form here, so a ledger named "A&B" shows in this
            ' message as "A&amp;B".
            processThread.Show("Extracting " & Ledger & " Transactions" & "..." & "Please wait...")

            ' In VB, comparing a string to Nothing with "=" is also true for an empty string, so
            ' an empty reply skips the entity clean-up.
            If ResponseXML_String = Nothing Then
                GlobalVariable1.EndProgressBar()
            Else
                ' The four regex alternatives are tried left to right at each position.
                ' "&#13;&#10;" is therefore removed as one pair before the single forms are tried.
                Try
                    Dim originalString As String
                    originalString = ResponseXML_String
                    Dim regexObj As Regex
                    ' Removes encoded CR/LF and &quot; entities, which would otherwise reach the
                    ' cell text.
                    regexObj = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    Dim replacedString As String = regexObj.Replace(originalString, "")
                    ResponseXML_String = replacedString
                Catch ex As Exception
                End Try
            End If
            Try
                ' U+0005 is not allowed in XML 1.0, and XmlDocument.Load throws on it.
                ResponseXML_String = ResponseXML_String.Replace(ChrW(5), " ")
            Catch ex As Exception
            End Try
            Try
                ' A fresh document is built per ledger, so nothing parsed for one ledger carries
                ' into the next.
                Dim xmlDoc As New XmlDocument
                Try
                    ' If the string does not parse, GetNewXMLFile is given it and the document is
                    ' loaded from test_Db.XML instead. That file is deleted near the end only on
                    ' the path where rows were found.
                    xmlDoc.Load(New StringReader(ResponseXML_String))
                Catch ex As Exception
                    GetNewXMLFile(ResponseXML_String)
                    ' If this second load also throws, the outer Catch ends the progress bar and
                    ' this ledger adds no rows to the grid.
                    xmlDoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try
                Try
                    ResponseXML_String = ResponseXML_String.Replace("&amp:", "&")
                Catch ex As Exception

                End Try

                ' The absolute path returns the root. The field elements are read as direct
                ' children of ENVELOPE, so each voucher is a run of sibling elements.
                Dim Nodes As XmlNodeList = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE")

                ' Six parallel lists are created fresh for each ledger, inside the Try. Index i in
                ' one list is meant to describe the same voucher as index i in the others.
                Dim DSPVCHDATE_String As String = Nothing
                Dim Dates As New ArrayList

                Dim DSPVCHLEDACCOUNT_String As String = Nothing
                Dim DSPVCHLEDACCOUNTs As New ArrayList

                Dim DSPVCHTYPE_String As String = Nothing
                Dim DSPVCHTYPEs As New ArrayList

                Dim DSPEXPLVCHNUMBER_String As String = Nothing
                Dim DSPEXPLVCHNUMBERs As New ArrayList

                Dim DSPVCHDRAMT_String As String = Nothing
                Dim DSPVCHDRAMTs As New ArrayList

                Dim DSPVCHCRAMT_String As String = Nothing
                Dim DSPVCHCRAMTs As New ArrayList

                For Each node As XmlNode In Nodes
                    Dim st_ As Integer = 0

                    Dim it_ As XmlNodeList
                    it_ = node.SelectNodes("DSPVCHDATE")
                    For Each item As XmlNode In it_
                        Try
                            DSPVCHDATE_String = item.InnerText
                            ' The date text is wrapped as CDate('...'). A value X is stored as
                            ' CDate('X'), and the two Replace calls on column A near the end strip
                            ' the wrapper, leaving the text from the reply.
                            DSPVCHDATE_String = "CDate('" & DSPVCHDATE_String & "')"
                            Dates.Add(DSPVCHDATE_String)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim ledAccountNodes As XmlNodeList = node.SelectNodes("DSPVCHLEDACCOUNT")
                    For Each item_ As XmlNode In ledAccountNodes
                        Try
                            DSPVCHLEDACCOUNT_String = item_.InnerText
                            DSPVCHLEDACCOUNTs.Add(DSPVCHLEDACCOUNT_String)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim vchTypeNodes As XmlNodeList = node.SelectNodes("DSPVCHTYPE")
                    For Each DSPVCHTYPE__ As XmlNode In vchTypeNodes
                        Try
                            ' An empty type is stored as "-" so the voucher still takes a slot in
                            ' the list, and "-" never equals "Jrnl", so such a voucher is not
                            ' written as a row.
                            If DSPVCHTYPE__.InnerText <> "" Then
                                DSPVCHTYPE_String = DSPVCHTYPE__.InnerText
                            Else
                                DSPVCHTYPE_String = "-"
                            End If
                            DSPVCHTYPEs.Add(DSPVCHTYPE_String)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim vchNumberNodes As XmlNodeList = node.SelectNodes("DSPEXPLVCHNUMBER")
                    For Each vchNumberNode As XmlNode In vchNumberNodes
                        Try
                            If vchNumberNode.InnerText <> "" Then
                                DSPEXPLVCHNUMBER_String = vchNumberNode.InnerText
                                ' Drops the first 6 characters, then the last one. An 11-character
                                ' value keeps 4. A value shorter than 6 throws, the Catch skips
                                ' the Add, and later numbers shift one position.
                                DSPEXPLVCHNUMBER_String = DSPEXPLVCHNUMBER_String.Remove(0, 6)
                                ' The length is taken after Trim, from the text Remove acts on.
                                DSPEXPLVCHNUMBER_String = DSPEXPLVCHNUMBER_String.Trim().Remove(DSPEXPLVCHNUMBER_String.Trim().Length - 1)
                            Else
                                ' An empty voucher number is stored as "-", keeping its slot so
                                ' later numbers stay aligned with their vouchers.
                                DSPEXPLVCHNUMBER_String = "-"
                            End If
                            DSPEXPLVCHNUMBERs.Add(DSPEXPLVCHNUMBER_String)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim drAmtNodes As XmlNodeList = node.SelectNodes("DSPVCHDRAMT")
                    For Each n As XmlNode In drAmtNodes
                        Try
                            DSPVCHDRAMT_String = n.InnerText
                            ' Every minus sign is removed, so a debit of "-1500.00" is stored as
                            ' "1500.00".
                            DSPVCHDRAMT_String = DSPVCHDRAMT_String.Replace("-", "")
                            DSPVCHDRAMTs.Add(DSPVCHDRAMT_String)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim crAmtNodes As XmlNodeList = node.SelectNodes("DSPVCHCRAMT")
                    For Each n As XmlNode In crAmtNodes
                        Try
                            DSPVCHCRAMT_String = n.InnerText
                            ' Credit amounts are kept exactly as received, minus signs included,
                            ' unlike the debits above.
                            DSPVCHCRAMTs.Add(DSPVCHCRAMT_String)
                        Catch ex As Exception

                        End Try
                    Next

                    ' Rows are paired by position across the six lists, and the count comes from
                    ' the date elements. A voucher missing any one element shifts every later
                    ' pairing. An index past the end of DSPVCHTYPEs throws to the outer Catch,
                    ' which drops the rest of this ledger's rows.
                    For i As Integer = 0 To it_.Count - 1

                        ' Only vouchers whose type text is exactly "Jrnl" become grid rows. The
                        ' match is case-sensitive.
                        If DSPVCHTYPEs(i).ToString = "Jrnl" Then

                            ' Each cell below has its own Try. A list that is shorter than the
                            ' date list leaves only that one cell empty, while the row itself
                            ' stays.
                            DGV_LedVch_Summary.Rows.Add()

                            Try
                                ' Cells 0 to 6 hold date, ledger name, account, voucher type,
                                ' voucher number, debit and credit. The Excel steps below address
                                ' them as columns A to G: D type, E number, F debit, G credit.
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(0).Value = Dates(i)
                            Catch ex As Exception
                            End Try

                            Try
                                ' Character references such as "&amp;" and "&#194;" are turned back for display.
                                Ledger = System.Net.WebUtility.HtmlDecode(Ledger)
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(1).Value = Ledger

                            Catch ex As Exception
                            End Try
                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(2).Value = DSPVCHLEDACCOUNTs(i)
                            Catch ex As Exception
                            End Try
                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(3).Value = DSPVCHTYPEs(i)
                            Catch ex As Exception
                            End Try
                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(4).Value = DSPEXPLVCHNUMBERs(i)
                            Catch ex As Exception
                            End Try
                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(5).Value = DSPVCHDRAMTs(i)
                            Catch ex As Exception
                            End Try
                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(6).Value = DSPVCHCRAMTs(i)
                            Catch ex As Exception
                            End Try
                        End If
                    Next
                Next
            Catch ex As Exception
                ' Rows already added for this ledger before the failure stay in the grid, and the
                ' loop moves on to the next ledger.
                GlobalVariable1.EndProgressBar()
            End Try

        Next
        GFName = "PymtCashBankTrans"
        ' RowCount counts rows gathered across all ledgers. Zero means no reply yielded a Jrnl
        ' voucher, and a single notice sheet is written instead of the table.
        If DGV_LedVch_Summary.RowCount = 0 Then
            Try
                Dim xlWorkSheetNew As Object
                xlWorkSheetNew = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                Dim Sheet_Name As String = "PymtCashBankTrans"


                Try
                    ' The name returned for "PymtCashBankTrans" is kept in SheetFileName and
                    ' applied to the new sheet. If either step throws, the sheet keeps the name
                    ' Excel gave it.
                    SheetFileName = GlobalVariable1.ListOfSheetNames(Sheet_Name)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
                Catch ex As Exception

                End Try

                ' A1:XFD1048576 is the full grid of a current Excel sheet, 16384 columns by
                ' 1048576 rows.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                ' Although the sheet is new, its whole grid is selected and cleared. That
                ' selection stays in place for the bold step that follows.
                Globals.ThisAddIn.Application.Selection.ClearContents
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "No Records Found"
                ' Selection is still the whole sheet here, so every cell is made bold, not only
                ' A1.
                Globals.ThisAddIn.Application.Selection.Font.Bold = True
                Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                ' Exit Sub is reached only if nothing above threw. If something did, the Catch
                ' lets execution fall through to the header freeze and the filter steps further
                ' down.
                Exit Sub
            Catch ex As Exception

            End Try
        Else
            ' Validation is reset here, so the later test on RowCount and Validation always takes
            ' its Else path on this branch, whatever the last ledger's reply was. Its first path
            ' runs only when the no-rows branch threw before Exit Sub.
            Validation = "No"

            Dim xlWorkSheetNew As Object
            xlWorkSheetNew = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

            Dim Sheet_Name As String = "PymtCashBankTrans"


            Try
                SheetFileName = GlobalVariable1.ListOfSheetNames(Sheet_Name)
                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
            Catch ex As Exception

            End Try

            Try
                '**************************************HEADERS***************************************
                GlobalVariable1.Delimiters()
            Catch ex As Exception

            End Try

            Dim loopcount As Integer = 0
            ' Row 1 gets each grid column's header text, grid column n going to sheet column n +
            ' 1.
            For loopcount = 0 To DGV_LedVch_Summary.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, loopcount + 1) = DGV_LedVch_Summary.Columns(loopcount).HeaderText.ToString
            Next

            Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            ' Missing.Value fills Range's optional second argument, so Range("A1", misValue) is
            ' the single cell A1.
            Dim misValue As Object = System.Reflection.Missing.Value

            With xlWorkSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True

                ' Headers were already written to row 1, so only the cell values are copied.
                DGV_LedVch_Summary.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText

                ' GetClipboardContent returns only selected cells, so everything is selected
                ' first.
                DGV_LedVch_Summary.SelectAll()
                ' The grid's Unicode text separates cells with tabs and rows with line breaks.
                ' TryCast yields Nothing if that format is not a string.
                Dim dataText As String = TryCast(DGV_LedVch_Summary.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                ' The grid reaches the sheet through the clipboard, which replaces whatever the
                ' user had copied. It is cleared after the paste.
                Clipboard.SetText(dataText, TextDataFormat.UnicodeText)
                ' The paste target is rows 2 to RowCount+1. Fifty grid rows fill rows 2 to 51.
                .Range("A2:" & GlobalVariable1.ConvertToLetter(DGV_LedVch_Summary.ColumnCount) & DGV_LedVch_Summary.RowCount + 1, misValue).Select()
                ' Pasting tab-separated text splits each line across the columns of the selected
                ' block, starting at A2.
                .Paste()
                Clipboard.Clear()
            End With
            ' xlWorkSheet is passed to releaseObject1 once the With block is done. The steps after
            ' it work through ActiveSheet instead of this variable.
            releaseObject1(xlWorkSheet)

            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

            ' The whole used range is set to top and left here. The header row is then centred
            ' further down, and specific columns are re-aligned later on the rows path.
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = ExcelX.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = ExcelX.XlHAlign.xlHAlignLeft


            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = ExcelX.XlHAlign.xlHAlignLeft


            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            ' FreezePanes with row 2 selected freezes everything above it, so the header row stays
            ' in view while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = ExcelX.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = ExcelX.XlHAlign.xlHAlignCenter

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

            ' Any column wider than 80 after autofit is capped at 80 and wrapped.
            For i As Integer = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                ' The column is selected because its width is read and set through Selection. The
                ' loop leaves row 1 of the last column selected.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select
            Next

        End If

        ' FreezeHeaderRow runs on both paths, including a no-rows run that did not reach Exit Sub.
        GlobalVariable1.FreezeHeaderRow()
        ' Because the rows branch set Validation to "No", the first path here runs only when the
        ' grid is empty, and it does nothing but strip the date wrappers.
        If DGV_LedVch_Summary.RowCount = 0 Or Validation = "Yes" Then
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False

                Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()

                ' xlPart matches the text anywhere in a cell, so after both calls "CDate('X')"
                ' becomes "X". MatchCase is off, so any casing of the wrapper is removed.
                Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=ExcelX.XlLookAt.xlPart, SearchOrder:=ExcelX.XlSearchOrder.xlByRows,
                                                   MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=ExcelX.XlLookAt.xlPart, SearchOrder:=ExcelX.XlSearchOrder.xlByRows,
                                                   MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Catch ex As Exception


            End Try
        Else
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
            Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=ExcelX.XlLookAt.xlPart, SearchOrder:=ExcelX.XlSearchOrder.xlByRows,
                                               MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=ExcelX.XlLookAt.xlPart, SearchOrder:=ExcelX.XlSearchOrder.xlByRows,
                                               MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

            Try
                GlobalVariable1.HormoniseColName()
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                ' Range.AutoFilter with no arguments toggles the filter drop-downs on the region
                ' around A1. On this path they are switched on here.
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                ' The Select then EntireColumn.Select pairs set whole columns: A right, B and C
                ' left, D to F right, G left.
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = ExcelX.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = ExcelX.XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.Range("D2:F2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = ExcelX.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = ExcelX.XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            Catch ex As Exception

            End Try


            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").EntireColumn.Select

                ' The "Comma" style goes on F and G, the debit and credit columns.
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Globals.ThisAddIn.Application.Selection.EntireRow.Select
                ' The header row is set to left, overriding the centring applied to row 1 earlier.
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = ExcelX.XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception

            End Try

            Try
                ' Rows with a blank voucher type are removed. SpecialCells raises an error when no
                ' blank cells exist, and the Catch absorbs it.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("D").SpecialCells(ExcelX.XlCellType.xlCellTypeBlanks).EntireRow.Delete()

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception

            End Try
            ' Sorts by date, then voucher type, then voucher number, keeping row 1 as the header.
            ' The key ranges are read from the active sheet, while the sort object comes from the
            ' sheet named by LedgerName1. If no such sheet exists, the Catch skips sorting.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Clear
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("A2:A1048576"), SortOn:=ExcelX.XlSortOn.xlSortOnValues _
                    , Order:=ExcelX.XlSortOrder.xlAscending, DataOption:=ExcelX.XlSortDataOption.xlSortNormal)
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("D2:D1048576"), SortOn:=ExcelX.XlSortOn.xlSortOnValues _
                    , Order:=ExcelX.XlSortOrder.xlAscending, DataOption:=ExcelX.XlSortDataOption.xlSortNormal)
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("E2:E1048576"), SortOn:=ExcelX.XlSortOn.xlSortOnValues _
                    , Order:=ExcelX.XlSortOrder.xlAscending, DataOption:=ExcelX.XlSortDataOption.xlSortNormal)
                With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort
                    ' The sort covers the whole sheet. With Header set to xlYes, row 1 stays in
                    ' place while rows 2 down are ordered by the three keys above.
                    .SetRange(Globals.ThisAddIn.Application.Range("A1:XFD1048576"))
                    .Header = ExcelX.XlYesNoGuess.xlYes
                    .MatchCase = False
                    .Orientation = ExcelX.Constants.xlBoth
                    .SortMethod = ExcelX.XlSortMethod.xlPinYin
                    .Apply()
                End With
            Catch ex As Exception

            End Try


            Try
                ' This removes the file that the parse fallback may have loaded. The check is made
                ' only on this path, where rows were found.
                If (System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & "test_Db.XML")) = True Then
                    System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\" & "test_Db.XML")
                End If
            Catch ex As Exception

            End Try
        End If
        Dim noOfRows As Integer
        ' The row count is taken before any deletion and bounds both the row selection and the
        ' filter range.
        noOfRows = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        Dim val As String
        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            ' This second no-argument AutoFilter call toggles again. Where the filter was switched
            ' on above, it goes off here before the filtered range is set with explicit criteria.
            Globals.ThisAddIn.Application.Selection.AutoFilter
            ' With a used range of 51 rows, val is "2:51", which selects every data row below the
            ' header.
            val = CStr("2:" & noOfRows & "")

            Globals.ThisAddIn.Application.ActiveSheet.Rows(val).Select
            ' Field 6 is column F, the debit amount. Only rows with an empty debit stay visible.
            Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$G$" & noOfRows & "").AutoFilter(Field:=6, Criteria1:="=")
            ' The rows were selected before filtering. Deleting whole rows under an active
            ' AutoFilter removes only the visible ones, so rows without a debit go and payments
            ' stay.
            Globals.ThisAddIn.Application.Selection.Delete(Shift:=ExcelX.XlDirection.xlUp)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            ' ShowAllData raises an error when no filter is in effect. The Catch then skips the
            ' column drop and the rename that follow.
            Globals.ThisAddIn.Application.ActiveSheet.ShowAllData
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            ' With credits gone, column G is dropped and the remaining debit column F is renamed
            ' "Amount".
            Globals.ThisAddIn.Application.ActiveSheet.Columns("G:G").Delete

            Globals.ThisAddIn.Application.ActiveSheet.Range("F1").Select
            ' FormulaR1C1 given plain text stores it as a constant, so F1 becomes the header
            ' "Amount" for the debit values.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Amount"
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
        Catch ex As Exception

        End Try
    End Sub

End Class
