' Pulls voucher rows for each ledger in a list from an XML export service, keeps the rows whose
' counter account is cash (or every row when the ledger itself is named cash), and writes them to
' a new Excel worksheet. For each ledger, the name is escaped for XML and a Ledger Vouchers export
' for the form's date range is sent through Response_TallyRequest. The reply then has replacement
' characters mapped back, text patched and control references stripped before it is parsed. Parsed
' values go into six parallel lists that are joined by index into DGV_LedVch_Summary. After all
' ledgers, the grid is copied through the clipboard into a new sheet, which is then aligned,
' number-formatted, filtered, cleaned of blank-type rows and sorted. The method shares class
' fields such as Ledger, RequestXML and Validation with other members, and it switches Excel's
' ScreenUpdating and DisplayAlerts off.
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Xml
Imports Microsoft.Office.Interop
Imports System.Math
Imports Microsoft.Win32


Partial Public Class Frm_LedgerScrutiny_3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes no arguments and returns nothing. Its inputs come from form controls and class fields:
    ''' the ledger list, the two date pickers, pfFolderPath and LedgerName1. Its results land in
    ''' DGV_LedVch_Summary and in the active workbook, so each call adds another sheet.
    ''' </summary>
    Private Sub CashCreditsInCapitalAccount4LedgerOptions()
        ' Screen updating and alerts are turned off for the sheet adds, pastes and deletes that
        ' follow. In this method, ScreenUpdating is set back to True only in the catch that
        ' handles a failed request. DisplayAlerts is set False again before each later sheet
        ' delete and column A replace.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' DataSource is cleared before Rows.Clear because a DataGridView bound to a data source
        ' refuses to clear its rows directly. Together the two calls keep rows from an earlier run
        ' out of this one, since the row loop only appends.
        DGV_LedVch_Summary.DataSource = Nothing
        DGV_LedVch_Summary.Rows.Clear()
        STartProgressBar()

        Dim MyXMLResponse As String = Nothing
        ' RequestXML is a class field, not a local; it is rebuilt in full for each ledger just
        ' before Response_TallyRequest is called.
        RequestXML = Nothing
        ' Item keeps the ledger name exactly as listed, while the field Ledger holds the escaped
        ' copy used in the request. The grid's ledger column and the read-error message both go
        ' back to Item, so the user never sees the escaped form there.
        For Each Item In Ary_CrCapitalAcct4Ledegrs
            Ledger = Item.ToString
            ' Each check below runs in turn, so every listed character found is replaced.
            ' The name is placed inside XML element text, so a bare "&" would make the request
            ' invalid, and a double quote is sent as "&quot;" so the name stays whole.
            If Ledger.Contains("&") = True Then
                Try
                    ' Escaping "&" first matters because the later steps insert references that
                    ' start with "&", and those must not be escaped again. For example, "Â&Co"
                    ' becomes "&#194;&amp;Co" rather than "&amp;#194;&amp;Co".
                    Ledger = Ledger.Replace("&", "&amp;")
                Catch ex As Exception
                End Try
            End If
            If Ledger.Contains("""") = True Then
                Try
                    Ledger = Ledger.Replace("""", "&quot;")
                Catch ex As Exception
                End Try
            End If
            ' From here on, each circumflex letter in the chain becomes its decimal character
            ' reference, upper case first and then lower case; "Âbc" becomes "&#194;bc". The
            ' reply-side chain looks for these same references to decide which letter to restore.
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
            ' Angle brackets are escaped last, so "A<B>" becomes "A&lt;B&gt;" and cannot open or
            ' close an element inside LEDGERNAME. Because "&" was already handled, the "&" in
            ' these new references is left alone.
            Ledger = Ledger.Replace("<", "&lt;").Replace(">", "&gt;")
            Try

                ' The envelope asks for the Ledger Vouchers report of this ledger as XML, and the
                ' TDL block modifies that report. It sets ExplodeVNum to Yes, sets ExplodeFlag and
                ' ExplodeNarrFlag to No, and takes the period from the two date pickers. Day,
                ' month and year are joined with slashes without zero padding, so day 5 of month 3
                ' is written as 5/3/ followed by the year.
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
"<ADD> SET: SVFROMDATE :""" & Dtp_StartDate_Ext.Value.Day & "/" & Dtp_StartDate_Ext.Value.Month & "/" & Dtp_StartDate_Ext.Value.Year & """</ADD>" &
"<ADD> SET: SVTODATE :""" & Dtp_EndDate_Ext.Value.Day & "/" & Dtp_EndDate_Ext.Value.Month & "/" & Dtp_EndDate_Ext.Value.Year & """</ADD>" &
"<ADD> SET:ExplodeNarrFlag :""No""</ADD>" &
"</REPORT>" &
"</TDLMESSAGE>" &
"</TDL>" &
"</DESC>" &
"</BODY>" &
"</ENVELOPE>"
                MyXMLResponse = Nothing
                ' Response_TallyRequest returns the reply as a string. If it throws, the catch
                ' after this block shows the no-response message and moves to the next ledger, so
                ' that ledger adds no grid rows.
                MyXMLResponse = Response_TallyRequest()

                If Ledger.Contains("&#194;") = True Then
                    Try
                        MyXMLResponse = MyXMLResponse.Replace("?", "Â")
                    Catch ex As Exception
                    End Try
                    Try
                        MyXMLResponse = MyXMLResponse.Replace("�", "Â")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#264;") = True Then
                    Try
                        MyXMLResponse = MyXMLResponse.Replace("?", "Ĉ")
                    Catch ex As Exception
                    End Try
                    Try
                        MyXMLResponse = MyXMLResponse.Replace("�", "Ĉ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#202;") = True Then
                    Try
                        MyXMLResponse = MyXMLResponse.Replace("?", "Ê")
                    Catch ex As Exception
                    End Try
                    Try
                        MyXMLResponse = MyXMLResponse.Replace("�", "Ê")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#284;") = True Then
                    Try
                        MyXMLResponse = MyXMLResponse.Replace("?", "Ĝ")
                    Catch ex As Exception
                    End Try
                    Try
                        MyXMLResponse = MyXMLResponse.Replace("�", "Ĝ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#292;") = True Then
                    Try
                        MyXMLResponse = MyXMLResponse.Replace("?", "Ĥ")
                    Catch ex As Exception
                    End Try
                    Try
                        MyXMLResponse = MyXMLResponse.Replace("�", "Ĥ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#206;") = True Then
                    Try
                        MyXMLResponse = MyXMLResponse.Replace("?", "Î")
                    Catch ex As Exception
                    End Try
                    Try
                        MyXMLResponse = MyXMLResponse.Replace("�", "Î")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#308;") = True Then
                    Try
                        MyXMLResponse = MyXMLResponse.Replace("?", "Ĵ")
                    Catch ex As Exception
                    End Try
                    Try
                        MyXMLResponse = MyXMLResponse.Replace("�", "Ĵ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#212;") = True Then
                    Try
                        MyXMLResponse = MyXMLResponse.Replace("?", "Ô")
                    Catch ex As Exception
                    End Try
                    Try
                        MyXMLResponse = MyXMLResponse.Replace("�", "Ô")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#348;") = True Then
                    Try
                        MyXMLResponse = MyXMLResponse.Replace("?", "Ŝ")
                    Catch ex As Exception
                    End Try
                    Try
                        MyXMLResponse = MyXMLResponse.Replace("�", "Ŝ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#219;") = True Then
                    Try
                        MyXMLResponse = MyXMLResponse.Replace("?", "Û")
                    Catch ex As Exception
                    End Try
                    Try
                        MyXMLResponse = MyXMLResponse.Replace("�", "Û")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#372;") = True Then
                    Try
                        MyXMLResponse = MyXMLResponse.Replace("?", "Ŵ")
                    Catch ex As Exception
                    End Try
                    Try
                        MyXMLResponse = MyXMLResponse.Replace("�", "Ŵ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#374;") = True Then
                    Try
                        MyXMLResponse = MyXMLResponse.Replace("?", "Ŷ")
                    Catch ex As Exception
                    End Try
                    Try
                        MyXMLResponse = MyXMLResponse.Replace("�", "Ŷ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#7824;") = True Then
                    Try
                        MyXMLResponse = MyXMLResponse.Replace("?", "Ẑ")
                    Catch ex As Exception
                    End Try
                    Try
                        MyXMLResponse = MyXMLResponse.Replace("�", "Ẑ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#226;") = True Then
                    Try
                        MyXMLResponse = MyXMLResponse.Replace("?", "â")
                    Catch ex As Exception
                    End Try
                    Try
                        MyXMLResponse = MyXMLResponse.Replace("�", "â")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#265;") = True Then
                    Try
                        MyXMLResponse = MyXMLResponse.Replace("?", "ĉ")
                    Catch ex As Exception
                    End Try
                    Try
                        MyXMLResponse = MyXMLResponse.Replace("�", "ĉ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#234;") = True Then
                    Try
                        MyXMLResponse = MyXMLResponse.Replace("?", "ê")
                    Catch ex As Exception
                    End Try
                    Try
                        MyXMLResponse = MyXMLResponse.Replace("�", "ê")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#285;") = True Then
                    Try
                        MyXMLResponse = MyXMLResponse.Replace("?", "ĝ")
                    Catch ex As Exception
                    End Try
                    Try
                        MyXMLResponse = MyXMLResponse.Replace("�", "ĝ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#293;") = True Then
                    Try
                        MyXMLResponse = MyXMLResponse.Replace("?", "ĥ")
                    Catch ex As Exception
                    End Try
                    Try
                        MyXMLResponse = MyXMLResponse.Replace("�", "ĥ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#238;") = True Then
                    Try
                        MyXMLResponse = MyXMLResponse.Replace("?", "î")
                    Catch ex As Exception
                    End Try
                    Try
                        MyXMLResponse = MyXMLResponse.Replace("�", "î")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#309;") = True Then
                    Try
                        MyXMLResponse = MyXMLResponse.Replace("?", "ĵ")
                    Catch ex As Exception
                    End Try
                    Try
                        MyXMLResponse = MyXMLResponse.Replace("�", "ĵ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#244;") = True Then
                    Try
                        MyXMLResponse = MyXMLResponse.Replace("?", "ô")
                    Catch ex As Exception
                    End Try
                    Try
                        MyXMLResponse = MyXMLResponse.Replace("�", "ô")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#349;") = True Then
                    Try
                        MyXMLResponse = MyXMLResponse.Replace("?", "ŝ")
                    Catch ex As Exception
                    End Try
                    Try
                        MyXMLResponse = MyXMLResponse.Replace("�", "ŝ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#251;") = True Then
                    Try
                        MyXMLResponse = MyXMLResponse.Replace("?", "û")
                    Catch ex As Exception
                    End Try
                    Try
                        MyXMLResponse = MyXMLResponse.Replace("�", "û")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#373;") = True Then
                    Try
                        MyXMLResponse = MyXMLResponse.Replace("?", "ŵ")
                    Catch ex As Exception
                    End Try
                    Try
                        MyXMLResponse = MyXMLResponse.Replace("�", "ŵ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#375;") = True Then
                    Try
                        MyXMLResponse = MyXMLResponse.Replace("?", "ŷ")
                    Catch ex As Exception
                    End Try
                    Try
                        MyXMLResponse = MyXMLResponse.Replace("�", "ŷ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#7825;") = True Then
                    Try
                        MyXMLResponse = MyXMLResponse.Replace("?", "ẑ")
                    Catch ex As Exception
                    End Try
                    Try
                        MyXMLResponse = MyXMLResponse.Replace("�", "ẑ")
                    Catch ex As Exception
                    End Try
                Else
                    MyXMLResponse = MyXMLResponse.Replace("?", "")
                End If

                ' A reply containing an empty ENVELOPE element has no vouchers to read, so the
                ' ledger is skipped before any temporary sheet is made. Validation is a class
                ' field; it is set back to "No" once rows exist, before the final formatting
                ' choice reads it.
                If MyXMLResponse.Contains("<ENVELOPE></ENVELOPE>") = True Then
                    Validation = "Yes"
                    Continue For
                Else
                    Validation = "No"
                    Try
                        HttpReplace()
                    Catch ex As Exception
                    End Try
                End If

            Catch ex As Exception
                ' After the message, the loop moves on to the next ledger.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("No response received from Tally", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                EndProgressBar()
                Continue For
            End Try
            Try
                ' HttpReplace takes no arguments and nothing it returns is used here. Any
                ' exception from it is ignored, and processing continues with MyXMLResponse as it
                ' stands.
                HttpReplace()
            Catch ex As Exception
            End Try
            Dim TXT_Qry_SmartView As String = Nothing
            ' The value read from RTxt_XML is overwritten by the reply on the next line. The
            ' clipboard therefore receives the reply text, and only when that text isn't empty.
            TXT_Qry_SmartView = RTxt_XML.Text
            TXT_Qry_SmartView = MyXMLResponse
            If Not String.IsNullOrEmpty(TXT_Qry_SmartView) Then Windows.Forms.Clipboard.SetText(TXT_Qry_SmartView)
            ' Worksheets.Add with After set to the active sheet inserts a sheet right after it and
            ' makes the new sheet active. ActiveSheet.Delete removes it again a few steps later,
            ' with DisplayAlerts off so Excel shows no delete confirmation.
            Dim M_Resp As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(Type.Missing, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Try
                Try
                    ' CR and LF become spaces one by one, so a CRLF pair turns into two spaces.
                    ' This flattens the reply onto one line, which the exact-spacing pattern two
                    ' steps later relies on.
                    TXT_Qry_SmartView = TXT_Qry_SmartView.Replace(vbCr, " ")
                Catch ex As Exception
                End Try
                Try
                    TXT_Qry_SmartView = TXT_Qry_SmartView.Replace(vbLf, " ")
                Catch ex As Exception
                End Try
                ' Empty DSPVCHDATE elements are dropped before parsing so they don't count in the
                ' date node list, whose length sets how many rows the row loop reads for this
                ' ledger.
                If TXT_Qry_SmartView.Contains("<DSPVCHDATE></DSPVCHDATE>") = True Then
                    TXT_Qry_SmartView = TXT_Qry_SmartView.Replace("<DSPVCHDATE></DSPVCHDATE>", "")
                End If
                If TXT_Qry_SmartView.Contains("</DSPVCHCRAMT>") = True Then
                    ' An empty VCHLEDNARREXPLOSION element is added after every closing
                    ' DSPVCHCRAMT tag. Where the reply already had such an element exactly six
                    ' spaces later, the next step removes the inserted one again, leaving that
                    ' credit amount followed only by the element from the reply.
                    TXT_Qry_SmartView = TXT_Qry_SmartView.Replace("</DSPVCHCRAMT>", "</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>")
                End If
                If TXT_Qry_SmartView.Contains("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>") = True Then
                    TXT_Qry_SmartView = TXT_Qry_SmartView.Replace("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>", "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>")
                End If
            Catch ex As Exception
            End Try
            MyXMLResponse = TXT_Qry_SmartView
            Try
                ' Literal double quotes are dropped from the whole text and the ends are trimmed.
                ' The escaped form &quot; survives this step and is removed later by the regex.
                MyXMLResponse = MyXMLResponse.Replace("""", "").Trim()
            Catch ex As Exception
            End Try
            Try
                ' The clipboard that held the reply is cleared; a failure to open the clipboard is
                ' ignored.
                Windows.Forms.Clipboard.Clear()
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' This deletes the sheet added a few steps earlier, which is still the active one
                ' because nothing in between changes the active sheet.
                Globals.ThisAddIn.Application.ActiveSheet.Delete()
            Catch ex As Exception
            End Try

            EndProgressBar()

            ' Ledger is still escaped here, so a name with "&" shows as "&amp;" in this message.
            WINCER_PF.processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")

            ' In Visual Basic, comparing a String to Nothing with = is also True for an empty
            ' string. An empty reply therefore skips the regex and goes straight to the parsing
            ' steps.
            If MyXMLResponse = Nothing Then
                EndProgressBar()
                GoTo JMP_Prcd
            End If

            'Control Characters Removal
            Try
                Dim input = MyXMLResponse
                ' The alternatives are tried left to right at each position, so a CR LF reference
                ' pair is removed as one match. Single CR or LF references and &quot; are removed
                ' as well. For example, "A&#13;&#10;B&quot;" becomes "AB".
                Dim ctrlRegex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim output As String = ctrlRegex.Replace(input, "")
                MyXMLResponse = output
            Catch ex As Exception
            End Try

JMP_Prcd:
            Try
                ' Code point 5 is not a character XML 1.0 allows, so XmlDocument.Load would reject
                ' the text if it remained; it is turned into a space here. On a Nothing reply,
                ' Replace throws and the catch leaves the value unchanged.
                MyXMLResponse = MyXMLResponse.Replace(ChrW(5), " ")
            Catch ex As Exception
            End Try

            Try
                Dim xmlReaderDoc As New XmlDocument()
                ' The reply is first parsed straight from the string. If that fails, GetNewXMLFile
                ' is given the same text and test_Db.XML under pfFolderPath is loaded instead. If
                ' that load fails too, the outer catch reports a read error for this ledger, and
                ' no rows are added for it.
                Try
                    xmlReaderDoc.Load(New StringReader(MyXMLResponse))
                Catch ex As Exception
                    ' The test_Db.XML file is deleted at the very end of the method only on the
                    ' path where rows were found; after a no-records run it stays on disk.
                    GetNewXMLFile(MyXMLResponse)
                    xmlReaderDoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try

                Try
                    MyXMLResponse = MyXMLResponse.Replace("&amp:", "&")
                Catch ex As Exception
                End Try

                ' An absolute path selects the root element only if it is named ENVELOPE, so this
                ' list has at most one node. A root with any other name yields none and adds no
                ' rows.
                Dim myList_Entities = xmlReaderDoc.DocumentElement.SelectNodes("/ENVELOPE")
                Dim Dspvchdate As String = Nothing
                ' The six lists hold one output column each: date, counter account, voucher type,
                ' voucher number, debit and credit. Each is filled in document order from direct
                ' children of the root.
                Dim Ary_Dspvchdate As New ArrayList
                Dim Dspvchledaccount As String = Nothing
                Dim Ary_Dspvchledaccount As New ArrayList
                Dim Dspvchtype As String = Nothing
                Dim Ary_Dspvchtype As New ArrayList
                Dim Dspexplvchnumber As String = Nothing
                Dim Ary_Dspexplvchnumber As New ArrayList
                Dim Dspvchdramt As String = Nothing
                Dim Ary_Dspvchdramt As New ArrayList
                Dim Dspvchcramt As String = Nothing
                Dim Ary_Dspvchcramt As New ArrayList
                For Each Entity_Node As Xml.XmlNode In myList_Entities
                    Dim n As Integer = 0

                    ' Only direct children named DSPVCHDATE are matched; nested elements of the
                    ' same name are not.
                    Dim Dspvchdate_NL = Entity_Node.SelectNodes("DSPVCHDATE")
                    For Each Item_Suc As Xml.XmlNode In Dspvchdate_NL
                        Try
                            Dspvchdate = Item_Suc.InnerText
                            ' Each date is wrapped as CDate('…') before it goes into the grid.
                            ' After the paste, the Replace calls on column A strip the prefix and
                            ' then the suffix, leaving the text from the reply; X is stored as
                            ' CDate('X') and shown again as X.
                            Dspvchdate = "CDate('" & Dspvchdate & "')"
                            Ary_Dspvchdate.Add(Dspvchdate)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim DspvchLedAcc As Xml.XmlNodeList = Entity_Node.SelectNodes("DSPVCHLEDACCOUNT")
                    For Each Nd As Xml.XmlNode In DspvchLedAcc
                        Try
                            Dspvchledaccount = Nd.InnerText
                            Ary_Dspvchledaccount.Add(Dspvchledaccount)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim DspVchtype_NLL As Xml.XmlNodeList = Entity_Node.SelectNodes("DSPVCHTYPE")
                    For Each Item_Suc As Xml.XmlNode In DspVchtype_NLL
                        Try
                            ' An empty voucher type is stored as "-". Such rows therefore have a
                            ' non-blank column D and survive the later deletion of rows whose
                            ' column D is blank.
                            If Item_Suc.InnerText <> "" Then
                                Dspvchtype = Item_Suc.InnerText
                            Else
                                Dspvchtype = "-"
                            End If
                            Ary_Dspvchtype.Add(Dspvchtype)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim DspExplVchNumber_NLL As Xml.XmlNodeList = Entity_Node.SelectNodes("DSPEXPLVCHNUMBER")
                    For Each Item_Suc As Xml.XmlNode In DspExplVchNumber_NLL
                        Try
                            If Item_Suc.InnerText <> "" Then
                                Dspexplvchnumber = Item_Suc.InnerText
                                ' The number text loses its first six characters, then its
                                ' surrounding spaces, then its last character. For example,
                                ' "abcdef 12X" gives " 12X", then "12X", then "12". Text shorter
                                ' than six characters, or empty after the trim, makes Remove
                                ' throw, and the catch then adds nothing for that node.
                                Dspexplvchnumber = Dspexplvchnumber.Remove(0, 6)
                                Dspexplvchnumber = Dspexplvchnumber.Trim
                                Dspexplvchnumber = Dspexplvchnumber.Remove(Dspexplvchnumber.Length - 1)
                            Else
                                Dspexplvchnumber = "-"
                            End If
                            Ary_Dspexplvchnumber.Add(Dspexplvchnumber)
                        Catch ex As Exception
                        End Try

                    Next

                    Dim dspvchdrt_NL As Xml.XmlNodeList = Entity_Node.SelectNodes("DSPVCHDRAMT")
                    For Each Item_Suc As Xml.XmlNode In dspvchdrt_NL
                        Try
                            Dspvchdramt = Item_Suc.InnerText
                            ' Every minus sign is removed from the debit text, so "-1,500.00"
                            ' becomes "1,500.00"; credit text is stored unchanged.
                            Dspvchdramt = Dspvchdramt.Replace("-", "")
                            Ary_Dspvchdramt.Add(Dspvchdramt)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim dspvchcrt_NL As Xml.XmlNodeList = Entity_Node.SelectNodes("DSPVCHCRAMT")
                    For Each Item_Suc As Xml.XmlNode In dspvchcrt_NL
                        Try
                            Dspvchcramt = Item_Suc.InnerText
                            Ary_Dspvchcramt.Add(Dspvchcramt)
                        Catch ex As Exception
                        End Try
                    Next

                    ' Rows are joined by position: index k picks the k-th entry of each of the six
                    ' lists, so each list must stay in the same order as the date nodes. The lists
                    ' are created fresh for each ledger. An index past the end of the account list
                    ' throws here, outside the per-cell Try, and the outer catch then names this
                    ' ledger in a message and drops the rest of its rows.
                    For k = 0 To Dspvchdate_NL.Count - 1
                        Dim ChkPoint As String = Ary_Dspvchledaccount(k).ToString
                        ' A row is kept when its counter account is "cash" in any letter case, or
                        ' when the ledger being read is itself named "cash", in which case every
                        ' row is kept. For ledger "Capital A", a row with counter account "Cash"
                        ' is kept and one with "Bank" is skipped. Escaping never touches the
                        ' letters of "cash", so it makes no difference that Ledger may still be
                        ' escaped here.
                        If LCase(ChkPoint) = LCase("CASH") Or LCase(Ledger) = LCase("CASH") Then
                            ' Rows.Add appends one empty row, and each cell is then written
                            ' through RowCount - 1, the index of that new last row. Each cell has
                            ' its own Try, so a missing list entry leaves just that cell blank.
                            DGV_LedVch_Summary.Rows.Add()
                            Try
                                ' Cells 0 to 6 hold date, ledger, counter account, voucher type,
                                ' voucher number, debit and credit. Pasted from column A, they
                                ' land in columns A to G, which the later alignment, Comma style
                                ' and sort steps address by letter.
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(0).Value = Ary_Dspvchdate(k)
                            Catch ex As Exception
                            End Try
                            Try
                                ' The ledger name is shown as listed, before any escaping. Ledger
                                ' is changed in place, so later uses in this pass see the
                                ' restored name.
                                Ledger = Item.ToString
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(1).Value = Ledger
                            Catch ex As Exception
                            End Try
                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(2).Value = Ary_Dspvchledaccount(k)
                            Catch ex As Exception
                            End Try
                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(3).Value = Ary_Dspvchtype(k)
                            Catch ex As Exception
                            End Try
                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(4).Value = Ary_Dspexplvchnumber(k)
                            Catch ex As Exception
                            End Try
                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(5).Value = Ary_Dspvchdramt(k)
                            Catch ex As Exception
                            End Try
                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(6).Value = Ary_Dspvchcramt(k)
                            Catch ex As Exception
                            End Try
                        End If
                    Next
                Next
            Catch ex As Exception
                EndProgressBar()
                ' The message uses Item, the name as listed. The ledger's remaining rows are not
                ' added, but the outer loop continues with the next ledger.
                MessageBox.Show("Error in reading " & Item.ToString & " transactions: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
        Next
        ' GFName is a class field set to the report's fixed name; the same text is passed to
        ' ListOfSheetNames for the new sheet's name.
        GFName = "CashCrInCapitalAcct"
        ' With no rows at all, a sheet saying "No Records Found" is added and the method returns
        ' at Exit Sub. FreezeHeaderRow, the column A cleanup and the temp-file delete then don't
        ' run; control falls through to them only if something in this Try throws.
        If DGV_LedVch_Summary.RowCount = 0 Then
            Try
                Dim M_Resp_Nrec As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(Type.Missing, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim SheetNameX As String = "CashCrInCapitalAcct"
                Try
                    ' If ListOfSheetNames or the rename throws, the sheet keeps the name Excel
                    ' gave it when it was added.
                    SheetFileName = ListOfSheetNames(SheetNameX)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
                Catch ex As Exception
                End Try
                ' A1:XFD1048576 spans every cell of a sheet in the current Excel grid. The whole
                ' sheet is therefore cleared and, through Selection, set bold, including the
                ' message cell.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                Globals.ThisAddIn.Application.Selection.ClearContents
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "No Records Found"
                Globals.ThisAddIn.Application.Selection.Font.Bold = True
                Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Exit Sub
            Catch ex As Exception
            End Try

        Else
            ' Validation is reset so that the formatting choice after FreezeHeaderRow takes the
            ' full formatting branch for a sheet that has rows.
            Validation = "No"
            Dim M_Resp As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(Type.Missing, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim SheetNameX As String = "CashCrInCapitalAcct"
            Try
                SheetFileName = ListOfSheetNames(SheetNameX)
                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
            Catch ex As Exception
            End Try
            Try
                Delimiters()
            Catch ex As Exception
            End Try

            Dim i% = 0
            For i% = 0 To DGV_LedVch_Summary.Columns.Count - 1
                ' Row 1 gets the grid's header texts, with grid column i going to sheet column i +
                ' 1.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i% + 1) = DGV_LedVch_Summary.Columns(i%).HeaderText.ToString()
            Next i%
            Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            With xlWorkSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True
                Dim DGV_LedVch_CopyPaste As String
                ' The grid reaches the sheet through the clipboard. Headers are left out because
                ' row 1 already has them, SelectAll plus GetClipboardContent gives tab-separated
                ' Unicode text, and the target range is sized to the grid. With 40 grid rows, the
                ' range runs from A2 to row 41 in the column ConvertToLetter returns for the
                ' column count.
                DGV_LedVch_Summary.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_LedVch_Summary.SelectAll()
                DGV_LedVch_CopyPaste = TryCast(DGV_LedVch_Summary.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(DGV_LedVch_CopyPaste, TextDataFormat.UnicodeText)
                .Range("A2:" & ConvertToLetter(DGV_LedVch_Summary.ColumnCount) & DGV_LedVch_Summary.RowCount + 1, misValue).Select()
                .Paste()
                Clipboard.Clear()
            End With
            ' releaseObject1 is handed the COM reference held for the formatting block; later
            ' steps reach the sheet again through ActiveSheet.
            releaseObject1(xlWorkSheet)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()


            ' Each used column wider than 80 is capped at 80 and set to wrap, so a width of 120
            ' becomes 80 with wrapped text. Narrower columns keep their autofit width.
            For j = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1).entirecolumn.select
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1).select
            Next
        End If

        FreezeHeaderRow()

        ' On the path that had rows, Validation was just set to "No" and RowCount is above zero,
        ' so the Else branch runs. The first branch is reached only when the no-records block
        ' threw before its Exit Sub, and it then only strips the CDate wrappers.
        If DGV_LedVch_Summary.RowCount = 0 Or Validation = "Yes" Then
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
                ' Both Replace calls match part of each cell in column A, removing the prefix
                ' first and the suffix second. CDate('X') becomes X') and then X.
                Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=Excel.XlLookAt.xlPart,
                                                               SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=Excel.XlLookAt.xlPart,
                SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Catch ex As Exception
            End Try
        Else
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
            Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=Excel.XlLookAt.xlPart,
                                                           SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=Excel.XlLookAt.xlPart,
            SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

            Try
                ' HormoniseColName runs after the wrappers are removed; any failure in it is
                ' ignored.
                HormoniseColName()
            Catch ex As Exception
            End Try

            Try
                Globals.ThisAddIn.Application.Range("A1").Select
                ' AutoFilter on the single cell A1 applies to the block around it, which covers
                ' the header row and the pasted rows.
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception
            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            Try
                ' Column alignments follow the column meanings. A (date) is right-aligned, B and C
                ' (ledger and counter account) left, D to F (voucher type, number and debit)
                ' right, and G (credit) left.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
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

            Try
                ' Comma style is applied to F and G, the debit and credit columns.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").EntireColumn.Select
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception
            End Try

            Try
                ' Every row whose column D cell is blank is deleted. When there are no blank
                ' cells, Excel raises an error on SpecialCells, which the Try swallows.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("D").SpecialCells(Excel.XlCellType.xlCellTypeBlanks).EntireRow.Delete()
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception
            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select

                ' Sort fields on the sheet named by LedgerName1 are cleared first so keys left
                ' from an earlier sort don't run ahead of these. Rows are then ordered by column
                ' A, then D, then E, all ascending.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Clear
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("A2:A1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("D2:D1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("E2:E1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
                With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort
                    .SetRange(Globals.ThisAddIn.Application.Range("A1:XFD1048576"))
                    ' Header set to xlYes keeps row 1 out of the sort; any error in this block
                    ' leaves the rows in paste order.
                    .Header = Microsoft.Office.Interop.Excel.XlYesNoGuess.xlYes
                    .MatchCase = False
                    .Orientation = Microsoft.Office.Interop.Excel.Constants.xlBoth
                    .SortMethod = Microsoft.Office.Interop.Excel.XlSortMethod.xlPinYin
                    .Apply()
                End With
            Catch ex As Exception
            End Try
            Try
                ' This removes the file the parsing fallback may have written. Its presence is
                ' checked first, and a failed delete is ignored.
                If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try
        End If
    End Sub

End Class
