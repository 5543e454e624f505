' Builds a voucher listing for each ledger ticked in Chk_ListOfLedgers and writes it to a new
' Excel worksheet. For each ledger, the name is escaped into an XML export request, and the reply
' from GlobalVariable1.Response_TallyRequest is repaired for accented characters and stripped of
' encoded line breaks. The reply is then parsed so that every ledger entry of every voucher
' becomes a row in DGV_DisplayExt. After the loop, an optional ODBC query adds parent and primary
' group by ledger name, and the two amount columns are reduced to digits and points. The grid is
' the only hand-over between the request stage and the Excel stage: it is copied through the
' clipboard onto a sheet added after the active one, formatted, and trimmed of the group columns
' that were not asked for.
Imports System.Xml
Imports System.IO
Imports System.Data.Odbc
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Interop

Partial Public Class Frm_Audit_Exceptions
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes no arguments. Its inputs are the ticked ledgers, the two request options, Chk_Parent,
    ''' Chk_PrimaryGroup, JournalVouchersOnly and the year bounds gReMinVal and gReMaxVal. Its
    ''' outputs are the rows of DGV_DisplayExt and one new worksheet. It has three ways out: the
    ''' connection-error Exit Sub inside the loop, the empty-grid Exit Sub, and the normal end. Only
    ''' the normal end and the outer catch reach the final EndProgressBar call.
    ''' </summary>
    Private Sub ListOfLedgersDetails4Vouchers()
        ' In this method, screen updating is turned back on only on the connection-error path.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' Both settings belong to the Excel application object, so they apply to the whole Excel
        ' session, not only to the sheet made here.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            ' Any exception from SelectAll is swallowed. The loop below reads CheckedItems, so it
            ' processes whatever is ticked once this call returns.
            GlobalVariable1.SelectAll(Chk_ListOfLedgers)
        Catch ex As Exception
        End Try
        '>> Display List of Vouchers with every Ledger <<
        DGV_DisplayExt.Rows.Clear()
        ' Rows are added by hand below, which a DataGridView allows only when it has no
        ' DataSource.
        DGV_DisplayExt.DataSource = Nothing
        ' ADLedger holds one ledger's reply text at a time. It is reset before every request, so a
        ' failed request cannot reuse the previous ledger's reply.
        Dim ADLedger As String
        ' This Try spans the whole run, from the requests to the sheet formatting. Most steps
        ' inside have their own empty catches, so only errors outside those reach the message box
        ' at the end.
        Try
            ' In this method StartProgressBar1 is called only here, once for the whole run.
            ' EndProgressBar, by contrast, is called after each ledger's request and again on each
            ' way out.
            GlobalVariable1.StartProgressBar1()
            ADLedger = Nothing
            GlobalVariable1.RequestXML = Nothing
            ' With nothing ticked, the body never runs and the grid stays empty. The parent lookup
            ' may still run, and the method then ends on the "No Records Found" sheet.
            For Each LE In Chk_ListOfLedgers.CheckedItems
                ' Tr_Led keeps the name exactly as listed. Ledger is rewritten below and is the
                ' escaped form used in the request, the response repair and the progress message.
                Ledger = LE.ToString
                ' Ledger and Tr_Led are not declared in this method, so their values outlive it.
                ' Each pass overwrites both, and after the loop they hold the values for the last
                ' ticked ledger.
                Tr_Led = Ledger
                ' The name goes inside a quoted CHILDOF element, so "&" must become an entity and
                ' double quotes are dropped to keep the request well formed. Each check below runs
                ' in turn, so every listed character found is replaced. After them "<" becomes
                ' "&lt;".
                If (Ledger.Contains("&")) Then
                    Try
                        ' "&" has to be escaped first. The numeric references added by the checks
                        ' below begin with "&", and escaping "&" afterwards would turn "&#194;"
                        ' into "&amp;#194;".
                        Ledger = Ledger.Replace("&", "&amp;")
                    Catch ex As Exception
                    End Try
                End If
                If Ledger.Contains(Chr(34)) Then
                    Try
                        ' Removing the quotes means that a name such as A "B" Co is sent, matched
                        ' and shown as A B Co from here on.
                        Ledger = Ledger.Replace(Chr(34), "")
                    Catch ex As Exception
                    End Try
                End If
                ' Each accented character becomes a decimal character reference holding its code
                ' point: "Â" becomes "&#194;". The same reference text is searched for again in
                ' the response repair below, so the two lists must be kept in step.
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
                ' "Ẑ" and "ẑ" have code points above 255, so their references are longer
                ' ("&#7824;" and "&#7825;"). The repair chain matches that exact text.
                If Ledger.Contains("Ẑ") Then
                    Try
                        Ledger = Ledger.Replace("Ẑ", "&#7824;")
                    Catch ex As Exception
                    End Try
                End If
                ' Upper-case forms are handled before lower-case ones. Each check replaces only
                ' its own character and no reference contains another listed character, so the
                ' order of these checks does not change the result.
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
                ' The references added above contain no "<", so this step could come anywhere
                ' after them. It must stay after the "&" step, though, or "&lt;" would become
                ' "&amp;lt;".
                Ledger = Ledger.Replace("<", "&lt;")
                Try
                    If Rb_TallyGateway.Checked = True Then
                        ' Both branches send the same request. The range runs from 1 April of
                        ' gReMinVal to 31 March of gReMaxVal in dd/mm/yyyy form; for example 2023
                        ' and 2024 give 01/04/2023 to 31/03/2024. If neither option is checked,
                        ' RequestXML stays Nothing as set before the loop.
                        GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>Vouchers of Party</ID></HEADER><BODY><DESC><STATICVARIABLES><EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Chr(34) & "01/04/" & GlobalVariable1.gReMinVal & Chr(34) & "</SVFROMDATE><SVTODATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Chr(34) & "31/03/" & GlobalVariable1.gReMaxVal & Chr(34) & "</SVTODATE></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=" & Chr(34) & "Vouchers of Party" & Chr(34) & " ISMODIFY=" & Chr(34) & "No" & Chr(34) & "><TYPE>VOUCHERS:LEDGER</TYPE><CHILDOF>" & Chr(34) & "" & Ledger & "" & Chr(34) & "</CHILDOF><FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                    ElseIf Rb_Custom.Checked = True Then
                        GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>Vouchers of Party</ID></HEADER><BODY><DESC><STATICVARIABLES><EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Chr(34) & "01/04/" & GlobalVariable1.gReMinVal & Chr(34) & "</SVFROMDATE><SVTODATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Chr(34) & "31/03/" & GlobalVariable1.gReMaxVal & Chr(34) & "</SVTODATE></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=" & Chr(34) & "Vouchers of Party" & Chr(34) & " ISMODIFY=" & Chr(34) & "No" & Chr(34) & "><TYPE>VOUCHERS:LEDGER</TYPE><CHILDOF>" & Chr(34) & "" & Ledger & "" & Chr(34) & "</CHILDOF><FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                    End If
                    ' The request reaches Response_TallyRequest only through the shared
                    ' GlobalVariable1.RequestXML, which is set just above, since the call takes no
                    ' arguments. An exception from this call is not caught inside this block; it
                    ' goes to the catch that stops the whole run.
                    ADLedger = Nothing
                    ADLedger = GlobalVariable1.Response_TallyRequest()
                    Try
                        If (Ledger.Contains("&#194;")) Then
                            Try
                                ADLedger = ADLedger.Replace("?", "Â")
                            Catch ex As Exception
                            End Try
                            Try
                                ADLedger = ADLedger.Replace("�", "Â")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#264;")) Then
                            Try
                                ADLedger = ADLedger.Replace("?", "Ĉ")
                            Catch ex As Exception
                            End Try
                            Try
                                ADLedger = ADLedger.Replace("�", "Ĉ")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#202;")) Then
                            Try
                                ADLedger = ADLedger.Replace("?", "Ê")
                            Catch ex As Exception
                            End Try
                            Try
                                ADLedger = ADLedger.Replace("�", "Ê")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#284;")) Then
                            Try
                                ADLedger = ADLedger.Replace("?", "Ĝ")
                            Catch ex As Exception
                            End Try
                            Try
                                ADLedger = ADLedger.Replace("�", "Ĝ")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#292;")) Then
                            Try
                                ADLedger = ADLedger.Replace("?", "Ĥ")
                            Catch ex As Exception
                            End Try
                            Try
                                ADLedger = ADLedger.Replace("�", "Ĥ")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#206;")) Then
                            Try
                                ADLedger = ADLedger.Replace("?", "Î")
                            Catch ex As Exception
                            End Try
                            Try
                                ADLedger = ADLedger.Replace("�", "Î")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#308;")) Then
                            Try
                                ADLedger = ADLedger.Replace("?", "Ĵ")
                            Catch ex As Exception
                            End Try
                            Try
                                ADLedger = ADLedger.Replace("�", "Ĵ")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#212;")) Then
                            Try
                                ADLedger = ADLedger.Replace("?", "Ô")
                            Catch ex As Exception
                            End Try
                            Try
                                ADLedger = ADLedger.Replace("�", "Ô")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#348;")) Then
                            Try
                                ADLedger = ADLedger.Replace("?", "Ŝ")
                            Catch ex As Exception
                            End Try
                            Try
                                ADLedger = ADLedger.Replace("�", "Ŝ")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#219;")) Then
                            Try
                                ADLedger = ADLedger.Replace("?", "Û")
                            Catch ex As Exception
                            End Try
                            Try
                                ADLedger = ADLedger.Replace("�", "Û")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#372;")) Then
                            Try
                                ADLedger = ADLedger.Replace("?", "Ŵ")
                            Catch ex As Exception
                            End Try
                            Try
                                ADLedger = ADLedger.Replace("�", "Ŵ")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#374;")) Then
                            Try
                                ADLedger = ADLedger.Replace("?", "Ŷ")
                            Catch ex As Exception
                            End Try
                            Try
                                ADLedger = ADLedger.Replace("�", "Ŷ")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#7824;")) Then
                            Try
                                ADLedger = ADLedger.Replace("?", "Ẑ")
                            Catch ex As Exception
                            End Try
                            Try
                                ADLedger = ADLedger.Replace("�", "Ẑ")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#226;")) Then
                            Try
                                ADLedger = ADLedger.Replace("?", "â")
                            Catch ex As Exception
                            End Try
                            Try
                                ADLedger = ADLedger.Replace("�", "â")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#265;")) Then
                            Try
                                ADLedger = ADLedger.Replace("?", "ĉ")
                            Catch ex As Exception
                            End Try
                            Try
                                ADLedger = ADLedger.Replace("�", "ĉ")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#234;")) Then
                            Try
                                ADLedger = ADLedger.Replace("?", "ê")
                            Catch ex As Exception
                            End Try
                            Try
                                ADLedger = ADLedger.Replace("�", "ê")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#285;")) Then
                            Try
                                ADLedger = ADLedger.Replace("?", "ĝ")
                            Catch ex As Exception
                            End Try
                            Try
                                ADLedger = ADLedger.Replace("�", "ĝ")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#293;")) Then
                            Try
                                ADLedger = ADLedger.Replace("?", "ĥ")
                            Catch ex As Exception
                            End Try
                            Try
                                ADLedger = ADLedger.Replace("�", "ĥ")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#238;")) Then
                            Try
                                ADLedger = ADLedger.Replace("?", "î")
                            Catch ex As Exception
                            End Try
                            Try
                                ADLedger = ADLedger.Replace("�", "î")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#309;")) Then
                            Try
                                ADLedger = ADLedger.Replace("?", "ĵ")
                            Catch ex As Exception
                            End Try
                            Try
                                ADLedger = ADLedger.Replace("�", "ĵ")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#244;")) Then
                            Try
                                ADLedger = ADLedger.Replace("?", "ô")
                            Catch ex As Exception
                            End Try
                            Try
                                ADLedger = ADLedger.Replace("�", "ô")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#349;")) Then
                            Try
                                ADLedger = ADLedger.Replace("?", "ŝ")
                            Catch ex As Exception
                            End Try
                            Try
                                ADLedger = ADLedger.Replace("�", "ŝ")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#251;")) Then
                            Try
                                ADLedger = ADLedger.Replace("?", "û")
                            Catch ex As Exception
                            End Try
                            Try
                                ADLedger = ADLedger.Replace("�", "û")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#373;")) Then
                            Try
                                ADLedger = ADLedger.Replace("?", "ŵ")
                            Catch ex As Exception
                            End Try
                            Try
                                ADLedger = ADLedger.Replace("�", "ŵ")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#375;")) Then
                            Try
                                ADLedger = ADLedger.Replace("?", "ŷ")
                            Catch ex As Exception
                            End Try
                            Try
                                ADLedger = ADLedger.Replace("�", "ŷ")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#7825;")) Then
                            Try
                                ADLedger = ADLedger.Replace("?", "ẑ")
                            Catch ex As Exception
                            End Try
                            Try
                                ADLedger = ADLedger.Replace("�", "ẑ")
                            Catch ex As Exception
                            End Try
                        Else
                            ' When the name had none of the listed characters, every "?" is
                            ' removed from the entire response, including any inside narrations,
                            ' references or other fetched fields.
                            ADLedger = ADLedger.Replace("?", "")
                        End If
                    Catch ex As Exception
                    End Try
                    ' This line is reached whether or not the repair above failed. HttpReplace
                    ' takes no arguments and returns nothing used here. It is called again right
                    ' after this Try, so on the normal path it runs twice per ledger.
                    Try
                        GlobalVariable1.HttpReplace()
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    ' The method is left at once. Ledgers not yet requested are skipped, rows
                    ' already in the grid never reach Excel, and neither the ODBC lookup nor the
                    ' sheet steps run.
                    GlobalVariable1.EndProgressBar()
                    MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception
                End Try
                ' This runs for each ledger whose request returned, including ledgers skipped just
                ' below because the reply was empty.
                GlobalVariable1.EndProgressBar()
                ' The message shows the escaped name, so a ledger called "A & B" appears as "A
                ' &amp; B".
                WINCER_PF.processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")
                ' The comparison with Nothing is also true for an empty string. It skips only this
                ' ledger; the other ledgers are still requested and written.
                If ADLedger = Nothing Then
                    GlobalVariable1.EndProgressBar()
                    Continue For
                End If
                Try
                    Dim ADrputStr As String = ADLedger
                    ' Encoded line breaks and &quot; entities are removed before parsing, so text
                    ' fields arrive as single lines without double quotes.
                    Dim regex4 As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    ' Matches are removed outright rather than replaced by a space, so
                    ' "Line1&#13;&#10;Line2" becomes "Line1Line2".
                    Dim subst4 As String = regex4.Replace(ADrputStr, "")
                    ADLedger = subst4
                Catch ex As Exception
                End Try
                Try
                    ' Character 5 is a control character that XML 1.0 does not allow, so the Load
                    ' below would fail on it.
                    ADLedger = ADLedger.Replace(Microsoft.VisualBasic.ChrW(5), Microsoft.VisualBasic.ChrW(32)) 'Space
                Catch ex As Exception
                End Try
                Try
                    Dim objXmlDocument As New XmlDocument()
                    ' With no resolver, external DTDs and entities named in the response are not
                    ' fetched.
                    objXmlDocument.XmlResolver = Nothing
                    Try
                        ' If the text does not parse, GetNewXMLFile is called with it and the
                        ' document is read from test_Db.XML under pfFolderPath instead. A failure
                        ' in that second load skips the rest of this ledger. The same file is
                        ' deleted near the end of the run.
                        objXmlDocument.Load(New StringReader(ADLedger))
                    Catch ex As Exception
                        GetNewXMLFile(ADLedger)
                        objXmlDocument.Load(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                    End Try
                    Dim xmlLedgerList As XmlNodeList
                    ' The path is absolute, so it is resolved from the document root whatever node
                    ' SelectNodes is called on. Only VOUCHER elements directly under COLLECTION
                    ' are counted. A reply with another layout, or with no vouchers, gives an
                    ' empty list and no rows for this ledger.
                    xmlLedgerList = objXmlDocument.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")
                    Dim xmlNode As XmlNode
                    For Each xmlNode In xmlLedgerList
                        ' These values are reset for each voucher. A field that fails to read
                        ' therefore shows as empty (Date_V1 as Nothing) instead of carrying over
                        ' from the previous voucher.
                        Dim CVDate_1 As String = ""
                        Dim Type_1 As String = ""
                        Dim VchNumber_1 As String = ""
                        Dim Date_V1 As String = Nothing
                        Dim Optional_1 As String = "NO"
                        ' A missing child makes SelectSingleNode return Nothing and InnerText
                        ' throw. The catch leaves the remaining fields at their defaults, so a
                        ' voucher without VOUCHERTYPENAME still gets a row, with empty type and
                        ' number. Attendance vouchers are skipped and produce no row.
                        Try
                            ' If DATE is missing, the exception also skips the type, number and
                            ' optional reads. Such a voucher is never tested for Attendance or
                            ' Journal, so it gets rows even when JournalVouchersOnly is set.
                            CVDate_1 = xmlNode.SelectSingleNode("DATE").InnerText
                            Type_1 = xmlNode.SelectSingleNode("VOUCHERTYPENAME").InnerText
                            Try
                                If (Type_1 = "Attendance") Then
                                    Continue For
                                End If
                                ' The journal-only run (ListOfLedgersDetails4VouchersWithJournal) keeps
                                ' Journal vouchers alone.
                                If JournalVouchersOnly AndAlso Type_1 <> "Journal" Then
                                    Continue For
                                End If
                            Catch ex As Exception
                            End Try
                            ' If VOUCHERNUMBER is missing, the ISOPTIONAL test is skipped. If only
                            ' ISOPTIONAL is missing, the number is kept without a prefix.
                            VchNumber_1 = xmlNode.SelectSingleNode("VOUCHERNUMBER").InnerText
                            Optional_1 = xmlNode.SelectSingleNode("ISOPTIONAL").InnerText
                            ' ISOPTIONAL is compared without case, so "Yes", "YES" and "yes" all
                            ' prefix the number with "(Optional) ".
                            If (LCase(Optional_1) = LCase("Yes")) Then
                                ' Number "12" with ISOPTIONAL "Yes" is shown as "(Optional) 12".
                                VchNumber_1 = "(Optional) " & VchNumber_1
                            End If
                        Catch ex As Exception
                        End Try
#Region "Date Format"
                        Try
                            ' An empty CVDate_1 skips this block. DATE is read as yyyyMMdd:
                            ' "20230415" is checked as
                            ' "15/04/2023", then shown as "15 " plus getMonthName("04") plus "
                            ' 2023". CDate only validates; its result is overwritten on the next
                            ' line.
                            If CVDate_1 IsNot Nothing AndAlso CVDate_1 <> "" Then
                                ' CDate reads the text in the current culture's date order. Under
                                ' a day-first culture "15/04/2023" parses; under a month-first
                                ' culture it throws and the catch builds the same text. Either way
                                ' the shown value does not depend on culture.
                                Date_V1 = CDate(CVDate_1.Substring(6, 2) & "/" & CVDate_1.Substring(4, 2) & "/" & CVDate_1.Substring(0, 4))
                                Date_V1 = CVDate_1.Substring(6, 2) & " " & getMonthName(CVDate_1.Substring(4, 2)) & " " & CVDate_1.Substring(0, 4)
                            End If
                        Catch ex As Exception
                            ' The same text is built when CDate rejects the date. A DATE shorter
                            ' than eight characters throws here as well, which leaves this
                            ' ledger's remaining vouchers unprocessed.
                            Date_V1 = CVDate_1.Substring(6, 2) & " " & getMonthName(CVDate_1.Substring(4, 2)) & " " & CVDate_1.Substring(0, 4)
                        End Try
#End Region
                        Try
                            DGV_DisplayExt.Refresh()
                            ' The grid's columns by index are 0 date, 1 ledger, 2 type, 3 number,
                            ' 4 amounts holding a minus sign, 5 other amounts, 6 parent and 7
                            ' primary group. Setting the count before every Rows.Add keeps it at
                            ' eight.
                            DGV_DisplayExt.ColumnCount = 8
                        Catch ex As Exception
                        End Try
                        ' The row's ledger and amount cells are left empty here; the voucher's
                        ' first entry read below fills them.
                        DGV_DisplayExt.Rows.Add()
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = Date_V1
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = Type_1
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VchNumber_1
                        ' Entries are read from three places in this order: LEDGERENTRIES.LIST,
                        ' then ALLLEDGERENTRIES.LIST, then the accounting allocations under each
                        ' inventory entry. Each entry gives one ledger name and one amount.
                        Dim xmlSubNodeList As XmlNodeList = xmlNode.SelectNodes("LEDGERENTRIES.LIST")
                        Dim xmlSubNode As XmlNode
                        Dim vLoop As Integer = 0
                        For Each xmlSubNode In xmlSubNodeList
                            ' vLoop counts entries across all three entry lists of a voucher, not
                            ' per list. Only the very first entry of the voucher fills the row
                            ' added above. Every later entry, whichever list it comes from, adds
                            ' its own row repeating date, type and number. A voucher with no
                            ' entries at all keeps one row holding only date, type and number.
                            If vLoop = 0 Then
                                Dim VchLedger4 As String = ""
                                Dim VchLedger4Amt As String = ""
                                Try
                                    ' LEDGERNAME is read before AMOUNT, so a missing LEDGERNAME
                                    ' leaves both strings empty. A missing AMOUNT keeps the name,
                                    ' and the empty amount then goes to column 5 as an empty
                                    ' string.
                                    VchLedger4 = xmlSubNode.SelectSingleNode("LEDGERNAME").InnerText
                                    VchLedger4Amt = xmlSubNode.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = VchLedger4
                                ' A minus sign anywhere sends the amount to column 4; without one
                                ' it goes to column 5. When the text holds "=", only the part
                                ' after the first "=" is kept and the currency prefix is removed.
                                ' For "A = -₹ 1,500.00" that leaves " 1,500.00", which the
                                ' clean-up further down reduces to "1500.00".
                                If (VchLedger4Amt.Contains("-")) Then
                                    If (VchLedger4Amt.Contains("=")) Then
                                        ' Split on "=" keeps only element 1, the text between the
                                        ' first "=" and any second "=".
                                        Dim vchNarration() As String = VchLedger4Amt.Split("="c)
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = vchNarration(1).Replace("-₹ ", "")
                                    Else
                                        ' Without "=", every minus sign is removed here, so
                                        ' "-1500.00" becomes "1500.00".
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = VchLedger4Amt.Replace("-", "")
                                    End If
                                Else
                                    If (VchLedger4Amt.Contains("=")) Then
                                        Dim vchNarration() As String = VchLedger4Amt.Split("="c)
                                        ' The pattern has a space on both sides of the sign. "A =
                                        ' ₹ 1,500.00" splits to " ₹ 1,500.00", which leaves
                                        ' "1,500.00"; the commas go in the clean-up further down.
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = vchNarration(1).Replace(" ₹ ", "")
                                    Else
                                        ' A plain amount such as "1500.00" is copied unchanged and
                                        ' filtered later.
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = VchLedger4Amt
                                    End If
                                End If
                            Else
                                Try
                                    DGV_DisplayExt.Refresh()
                                    DGV_DisplayExt.ColumnCount = 8
                                Catch ex As Exception
                                End Try
                                DGV_DisplayExt.Rows.Add()
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = Date_V1
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = Type_1
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VchNumber_1
                                Dim VchLedger4 As String = ""
                                Dim VchLedger4Amt As String = ""
                                Try
                                    VchLedger4 = xmlSubNode.SelectSingleNode("LEDGERNAME").InnerText
                                    VchLedger4Amt = xmlSubNode.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = VchLedger4
                                If (VchLedger4Amt.Contains("-")) Then
                                    If (VchLedger4Amt.Contains("=")) Then
                                        Dim vchNarration() As String = VchLedger4Amt.Split("="c)
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = vchNarration(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = VchLedger4Amt.Replace("-", "")
                                    End If
                                Else
                                    If (VchLedger4Amt.Contains("=")) Then
                                        Dim vchNarration() As String = VchLedger4Amt.Split("="c)
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = vchNarration(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = VchLedger4Amt
                                    End If
                                End If
                            End If
                            ' The counter rises even when the entry's reads failed, so such an
                            ' entry still takes its own row, with blank ledger and amount.
                            vLoop = vLoop + 1
                        Next

                        ' Unlike the first list, this list has its own Try, so a failure while
                        ' reading it still lets the inventory allocations below be read. A failure
                        ' in the first list instead jumps to the catch that ends the rest of this
                        ' ledger.
                        Try
                            ' Same handling as the list above, continuing the shared vLoop count.
                            Dim xmlSubNodeList3 As XmlNodeList = xmlNode.SelectNodes("ALLLEDGERENTRIES.LIST")
                            Dim xmlSubNode3 As XmlNode
                            For Each xmlSubNode3 In xmlSubNodeList3
                                If vLoop = 0 Then
                                    Dim VchLedger4 As String = ""
                                    Dim VchLedger4Amt As String = ""
                                    Try
                                        VchLedger4 = xmlSubNode3.SelectSingleNode("LEDGERNAME").InnerText
                                        VchLedger4Amt = xmlSubNode3.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = VchLedger4
                                    If (VchLedger4Amt.Contains("-")) Then
                                        If (VchLedger4Amt.Contains("=")) Then
                                            Dim vchNarration() As String = VchLedger4Amt.Split("="c)
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = vchNarration(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = VchLedger4Amt.Replace("-", "")
                                        End If
                                    Else
                                        If (VchLedger4Amt.Contains("=")) Then
                                            Dim vchNarration() As String = VchLedger4Amt.Split("="c)
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = vchNarration(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = VchLedger4Amt
                                        End If
                                    End If
                                Else
                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 8
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows.Add()
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = Date_V1
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = Type_1
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VchNumber_1
                                    Dim VchLedger4 As String = ""
                                    Dim VchLedger4Amt As String = ""
                                    Try
                                        VchLedger4 = xmlSubNode3.SelectSingleNode("LEDGERNAME").InnerText
                                        VchLedger4Amt = xmlSubNode3.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = VchLedger4
                                    If (VchLedger4Amt.Contains("-")) Then
                                        If (VchLedger4Amt.Contains("=")) Then
                                            Dim vchNarration() As String = VchLedger4Amt.Split("="c)
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = vchNarration(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = VchLedger4Amt.Replace("-", "")
                                        End If
                                    Else
                                        If (VchLedger4Amt.Contains("=")) Then
                                            Dim vchNarration() As String = VchLedger4Amt.Split("="c)
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = vchNarration(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = VchLedger4Amt
                                        End If
                                    End If
                                End If
                                vLoop = vLoop + 1
                            Next
                        Catch ex As Exception
                        End Try
                        Try
                            ' Ledger allocations nested under inventory lines, with the same row
                            ' handling and shared vLoop count as the two lists above.
                            Dim xmlSubNodeList4 As XmlNodeList = xmlNode.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                            Dim xmlSubNode4 As XmlNode
                            ' Example: a voucher with two LEDGERENTRIES.LIST entries and one
                            ' allocation gives three rows. vLoop 0 fills the row added for the
                            ' voucher, and vLoop 1 and 2 each add a row.
                            For Each xmlSubNode4 In xmlSubNodeList4
                                If vLoop = 0 Then
                                    Dim VchLedger4 As String = ""
                                    Dim VchLedger4Amt As String = ""
                                    Try
                                        VchLedger4 = xmlSubNode4.SelectSingleNode("LEDGERNAME").InnerText
                                        VchLedger4Amt = xmlSubNode4.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = VchLedger4
                                    If (VchLedger4Amt.Contains("-")) Then
                                        If (VchLedger4Amt.Contains("=")) Then
                                            Dim vchNarration() As String = VchLedger4Amt.Split("="c)
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = vchNarration(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = VchLedger4Amt.Replace("-", "")
                                        End If
                                    Else
                                        If (VchLedger4Amt.Contains("=")) Then
                                            Dim vchNarration() As String = VchLedger4Amt.Split("="c)
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = vchNarration(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = VchLedger4Amt
                                        End If
                                    End If
                                Else
                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 8
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows.Add()
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = Date_V1
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = Type_1
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VchNumber_1
                                    Dim VchLedger4 As String = ""
                                    Dim VchLedger4Amt As String = ""
                                    Try
                                        VchLedger4 = xmlSubNode4.SelectSingleNode("LEDGERNAME").InnerText
                                        VchLedger4Amt = xmlSubNode4.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = VchLedger4
                                    If (VchLedger4Amt.Contains("-")) Then
                                        If (VchLedger4Amt.Contains("=")) Then
                                            Dim vchNarration() As String = VchLedger4Amt.Split("="c)
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = vchNarration(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = VchLedger4Amt.Replace("-", "")
                                        End If
                                    Else
                                        If (VchLedger4Amt.Contains("=")) Then
                                            Dim vchNarration() As String = VchLedger4Amt.Split("="c)
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = vchNarration(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = VchLedger4Amt
                                        End If
                                    End If
                                End If
                                vLoop = vLoop + 1
                            Next
                        Catch ex As Exception
                        End Try
                    Next
                Catch ex As Exception
                End Try
            Next

            ' Both parent and primary group are fetched when either box is ticked. The column not
            ' asked for is deleted after the paste.
            If Chk_Parent.Checked = True Or Chk_PrimaryGroup.Checked = True Then
                Try
                    ' This empty connection is replaced only when the pointer size is 4 or 8.
                    ' Otherwise Open fails on it, the catch at the end of this block is reached,
                    ' and columns 6 and 7 stay empty.
                    Dim objAdminCon As OdbcConnection = New OdbcConnection()
                    Dim dt_LIstOfLedgers = New DataTable

                    Try
                        ' A process can only use an ODBC DSN of its own bitness, so the DSN is
                        ' picked by pointer size: 4 bytes for a 32-bit process, 8 for 64-bit. Both
                        ' use port 9000.
                        If IntPtr.Size = 4 Then ' 32-bit process (x86)
                            objAdminCon = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                        ElseIf IntPtr.Size = 8 Then ' 64-bit process
                            objAdminCon = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                        End If
                    Catch ex As Exception
                    End Try
                    Dim strLIst4ParentandPG As String = ""
                    ' Result columns are read by position: 0 name, 1 parent, 2 primary group.
                    strLIst4ParentandPG = "Select $Name,$Parent,$_PrimaryGroup from ListofAllLedgers"

                    ' Open sits outside the inner Try. If it fails, the whole lookup is skipped
                    ' and the sheet is still built without parent or group values. The Finally
                    ' closes the connection whether Fill succeeds or not.
                    objAdminCon.Open()
                    Try
                        Dim CmdLIst4ParAndPG As New OdbcDataAdapter(strLIst4ParentandPG, objAdminCon)
                        ' Fill adds one DataRow per row the query returns, holding the three
                        ' selected fields in order.
                        CmdLIst4ParAndPG.Fill(dt_LIstOfLedgers)
                    Finally
                        objAdminCon.Close()
                    End Try

                    ' Every ledger from the query is compared with every grid row, so the cost
                    ' grows with ledgers times rows. Names match without regard to case, and a
                    ' later ledger with the same name overwrites earlier values.
                    For Each row As DataRow In dt_LIstOfLedgers.Rows
                        For rowCount = 0 To (DGV_DisplayExt.RowCount - 1) Step 1
                            If LCase(row(0)) = LCase(DGV_DisplayExt.Rows(rowCount).Cells(1).Value) Then
                                DGV_DisplayExt.Rows(rowCount).Cells(6).Value = row(1)
                                DGV_DisplayExt.Rows(rowCount).Cells(7).Value = row(2)
                            End If
                        Next
                    Next
                Catch ex As Exception
                End Try
            End If

            Try
                ' Every row is visited. A cell holding Nothing is left as it is, so rows whose
                ' amount went to the other column keep one blank amount.
                For i = 0 To DGV_DisplayExt.Rows.Count - 1 Step 1
                    If DGV_DisplayExt.Rows(i).Cells(4).Value IsNot Nothing Then 'Amount
                        ' Column 4 loses any remaining minus sign, so it holds magnitudes only.
                        DGV_DisplayExt.Rows(i).Cells(4).Value = DGV_DisplayExt.Rows(i).Cells(4).Value.ToString.Replace("-", "")  ' Temp assignment for doubtful /CANCELLED sign
                        Dim CheckingValue As String = DGV_DisplayExt.Rows(i).Cells(4).Value
                        If CheckingValue <> Nothing Then
                            ' Only digits and "." survive, so "1,23,456.50 Dr" becomes
                            ' "123456.50". The loop walks the original string while the copy
                            ' shrinks, so every character is checked once. An empty string is left
                            ' as it is.
                            For Each at In CheckingValue
                                ' Commas, spaces, currency signs and letters are all removed, so
                                ' "₹ 1,500.00" becomes "1500.00". Every "." is kept, so a value
                                ' with two points keeps both.
                                Select Case at
                                    Case "."c, "0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c
                                        Exit Select
                                    Case Else
                                        ' Replace removes every copy of the character at once.
                                        ' Later copies met by the loop then have nothing left to
                                        ' remove.
                                        CheckingValue = CheckingValue.Replace(at, String.Empty)
                                End Select
                            Next
                        End If
                        ' A value whose characters were all removed is written back as an empty
                        ' string, so the cell shows blank rather than zero.
                        DGV_DisplayExt.Rows(i).Cells(4).Value = CheckingValue
                    End If
                    ' Same filtering for column 5, where a minus sign is also dropped.
                    If DGV_DisplayExt.Rows(i).Cells(5).Value IsNot Nothing Then 'Amount
                        Dim CheckingValue1 As String = DGV_DisplayExt.Rows(i).Cells(5).Value
                        If CheckingValue1 <> Nothing Then
                            For Each at In CheckingValue1
                                Select Case at
                                    Case "."c, "0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c
                                        Exit Select
                                    Case Else
                                        CheckingValue1 = CheckingValue1.Replace(at, String.Empty)
                                End Select
                            Next
                        End If
                        DGV_DisplayExt.Rows(i).Cells(5).Value = CheckingValue1
                    End If
                Next
            Catch ex As Exception
            End Try

            ' These alignments only affect the grid on the form. The clipboard text carries no
            ' alignment, and the sheet gets its own alignment further down.
            DGV_DisplayExt.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_DisplayExt.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            ' With no rows, a sheet holding only "No Records Found" is added and the method ends
            ' without the formatting below.
            If DGV_DisplayExt.RowCount = 0 Then
                ' The progress bar is ended here because this path exits before the final
                ' EndProgressBar call.
                GlobalVariable1.EndProgressBar()
                ' Worksheets.Add with only the After argument places the new sheet right after the
                ' active one and makes it active. Every ActiveSheet call below relies on that.
                Dim sheetNameObj = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim SheetShtFN = GlobalVariable1.GFName
                Try
                    ' If this throws or Excel rejects the name, the sheet keeps the name Excel
                    ' gave it.
                    SheetFileName = GlobalVariable1.ListOfSheetNames(SheetShtFN)
                    ' Excel allows at most 31 characters in a sheet name, so "Vch_" leaves 27 for
                    ' SheetFileName before the rename is refused.
                    Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
                Catch ex As Exception
                End Try

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' Assigning plain text through FormulaR1C1 stores that text in A1 as it is.
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Globals.ThisAddIn.Application.Selection.Font.Bold = True
                Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit
                Exit Sub
            End If
            ' Tr_Bal is not declared in this method. It is set only on the path that has rows to
            ' write.
            Tr_Bal = "No"
            '' Processing Data in Excel
            Dim sheetNameObj4 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim SheetShtFN1 = GlobalVariable1.GFName
            Try
                ' If ListOfSheetNames throws, SheetFileName keeps its earlier value and the sheet
                ' keeps the name Excel gave it.
                SheetFileName = GlobalVariable1.ListOfSheetNames(SheetShtFN1)
                Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
            Catch ex As Exception
            End Try
            Try
                GlobalVariable1.Delimiters()
            Catch ex As Exception
            End Try
            ' Grid column i goes to sheet column i + 1, so the eight grid columns become A to H.
            ' The letters D to H and the range E:F used below depend on this mapping.
            For i = 0 To DGV_DisplayExt.Columns.Count - 1 Step 1
                ' Headers go in row 1 from the grid's own header texts. The data is then pasted
                ' from A2 without headers.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, (i + 1)) = DGV_DisplayExt.Columns.Item(i).HeaderText.ToString
            Next
            Dim xlSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            With xlSheet
                ' Row 1 is made bold before the paste. The paste starts at A2, so the header row
                ' keeps its format.
                .Range("A1", misValue).EntireRow.Font.Bold = True
                ' The grid is moved to Excel through the clipboard as Unicode text, so whatever
                ' the user had on the clipboard is replaced.
                DGV_DisplayExt.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_DisplayExt.SelectAll()
                ' GetClipboardContent returns the selected cells as a data object. Its Unicode
                ' text form is tab-separated with one line per grid row, which Excel splits into
                ' cells when pasted.
                Dim result As String = TryCast(DGV_DisplayExt.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(result, TextDataFormat.UnicodeText)
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                ' Paste writes into the active sheet at the selected cell, which is why A2 is
                ' selected on the line before.
                Globals.ThisAddIn.Application.ActiveSheet.Paste
            End With
            ' Later steps work through ActiveSheet, not xlSheet.
            releaseObject1(xlSheet)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            ' Top and left alignment is set on every used cell here. Later steps override it for
            ' the header row and for columns A and D to H.
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select
            ' With row 2 selected, FreezePanes keeps row 1 in view while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            ''''  Formatting Column Header..
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            ' AutoFit runs again after the header row turns bold and centred, and the width cap
            ' below reads the widths it sets.
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            ' Columns wider than 80 are capped at 80 and set to wrap, so long names and narrations
            ' stay readable.
            For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                ' Each column is selected so its width can be read through Selection. The last
                ' step of each pass moves the selection back to that column's header cell.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select()
            Next
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                ' This overrides the left alignment set on column A above. Columns are still A to
                ' H at this point: D, E and F go right, G and H go left, before G or H may be
                ' deleted.
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                ' Application.Cells refers to the cells of the active sheet, which is the sheet
                ' added above.
                Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 7).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.Cells(1, 8).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.Cells(1, 1).Select
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select
                ' E and F are the amount columns, taken from grid columns 4 and 5.
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception
            End Try
            Try
                If Chk_PrimaryGroup.Checked = False Then
                    ' Column H is deleted before G so that G still holds Parent when it is tested.
                    ' Deleting G first would shift Primary Group into G, and the wrong column
                    ' would go.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("H:H").Delete()
                End If
            Catch ex As Exception
            End Try
            Try
                ' Example: Parent ticked and Primary Group not ticked deletes only H, leaving
                ' Parent in G. With neither ticked, both columns go; they are empty anyway,
                ' because the lookup did not run.
                If Chk_Parent.Checked = False Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("G:G").Delete()
                End If
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            ' EndProgressBar is called here and again at the end of the method.
            GlobalVariable1.EndProgressBar()
            ' Deleting XML File which is added in the Program Files Path
            Try
                ' Removes the file the parse fallback reads, if one was made.
                If System.IO.File.Exists(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") = True Then
                    System.IO.File.Delete(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try
            ' These calls act on the finished sheet after the file clean-up. EmpCol and
            ' HormoniseColName share one Try, so if EmpCol throws, HormoniseColName does not run.
            GlobalVariable1.FreezeHeaderRow()
            Try
                EmpCol()
                GlobalVariable1.HormoniseColName()
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            ' AutoFilter without arguments switches filtering on for the region around A1, which
            ' on this new sheet is the pasted table.
            Globals.ThisAddIn.Application.Selection.AutoFilter
        Catch ex As Exception
            ' Failures not caught further in, such as in Worksheets.Add, the clipboard copy or the
            ' paste, land here. The sheet steps after the failure do not run, and the grid keeps
            ' its rows.
            GlobalVariable1.EndProgressBar()
            MessageBox.Show("Error: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
        ' Reached after the normal end and after the outer catch; the two Exit Sub paths leave
        ' before this line.
        GlobalVariable1.EndProgressBar()
    End Sub

End Class
