' Collects the journal-type lines of each ledger named in Ary_RcptPymtsCashBankLedgers into the
' grid DGV_LedVch_Summary, then writes them to a new worksheet, formats and sorts it, and reduces
' it to one Amount column. For every ledger, the name is escaped into XML character references and
' placed in an export request. The response text is repaired, parsed with XmlDocument, and split
' into six parallel lists that fill the grid. Shared members such as Ledger, RequestXML and
' Validation carry state between the steps and the helper calls. The clipboard and a temporary
' worksheet serve as scratch space for each ledger. Order matters: the grid is filled for all
' ledgers before the paste, the CDate wrapper written into column A is stripped afterwards, and
' the final filter removes rows with no credit before the debit column is dropped.
Imports System.IO
Imports System.Deployment.Application
Imports System.Data.OleDb
Imports System.IO.StringReader
Imports System.IO.Packaging
Imports System.Xml
Imports System.IO.StringWriter
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_LedgerScrutiny_3
    Inherits Form

    ''' <summary>
    ''' Takes no parameters. The ledgers come from Ary_RcptPymtsCashBankLedgers and the period comes
    ''' from Dtp_StartDate_Ext and Dtp_EndDate_Ext. Each ledger gets its own request and parse, and
    ''' a failure for one ledger is reported or ignored while the loop moves on. The output sheet
    ''' can therefore hold rows from some ledgers and not others.
    ''' </summary>
    Private Sub ReceiptsCashBankTransactions4LedgerOption()
        ' Screen updating and alerts are turned off before the many Select calls and sheet
        ' deletions below. With alerts off, the temporary sheet can also be deleted without a
        ' confirmation prompt.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' The data source is cleared first because a DataGridView bound to a data source throws on
        ' Rows.Clear. Rows are then added by hand for every ledger, so the grid accumulates across
        ' the whole loop.
        DGV_LedVch_Summary.DataSource = Nothing
        DGV_LedVch_Summary.Rows.Clear()
        STartProgressBar()
        Dim Y As String = Nothing
        RequestXML = Nothing
        ' There is one iteration per ledger name. Continue For skips a ledger when its response is
        ' an empty envelope or when the request step fails.
        For Each item In Ary_RcptPymtsCashBankLedgers

            ' Ledger is a shared member, not a local. It is overwritten for each ledger, escaped
            ' below, and decoded again for display while rows are added.
            Ledger = item.ToString()
            ' Each check below runs in turn, so every listed character found is replaced.
            If Ledger.Contains("&") = True Then
                Try
                    Ledger = Ledger.Replace("&", "&amp;")
                Catch ex As Exception
                End Try
            End If
            If Ledger.Contains("""") = True Then
                Try
                    ' Double quotes are escaped as "&quot;".
                    Ledger = Ledger.Replace("""", "&quot;")
                Catch ex As Exception

                End Try
            End If
            ' Accented letters become decimal numeric character references whose number is the
            ' letter's Unicode code point, so "Ĉ" becomes "&#264;". These references also mark the
            ' name for the response repair that follows the request.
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
            ' Angle brackets are escaped after the ampersand, so the "&" in "&lt;" and "&gt;" is
            ' not escaped again. For example, "A<B" becomes "A&lt;B".
            Ledger = Ledger.Replace("<", "&lt;").Replace(">", "&gt;")
            Try
                ' The escaped name goes inside LEDGERNAME. The report's from and to dates are
                ' built as day/month/year from the two pickers without zero padding, so day 5 of
                ' month 3 is written as 5/3 followed by the year.
                RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Ledger Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><LEDGERNAME>" & Ledger & "</LEDGERNAME></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Ledger Vouchers"" ISMODIFY=""Yes""><ADD> SET:ExplodeVNum :""Yes""</ADD><ADD> SET: ExplodeFlag :""No""</ADD><ADD> SET: SVFROMDATE :""" & Dtp_StartDate_Ext.Value.Day & "/" & Dtp_StartDate_Ext.Value.Month & "/" & Dtp_StartDate_Ext.Value.Year & """</ADD><ADD> SET: SVTODATE :""" & Dtp_EndDate_Ext.Value.Day & "/" & Dtp_EndDate_Ext.Value.Month & "/" & Dtp_EndDate_Ext.Value.Year & """</ADD><ADD> SET:ExplodeNarrFlag :""No""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                Y = Nothing
                ' RequestXML is set just before this call and is not passed to it; the response
                ' text comes back in Y. If Y is Nothing, the Replace and Contains calls below
                ' throw, and control goes to the catch that shows the no-response message.
                Y = Response_TallyRequest()
                If Ledger.Contains("&#194;") = True Then
                    Try
                        Y = Y.Replace("?", "Â")
                    Catch ex As Exception
                    End Try
                    Try
                        Y = Y.Replace("�", "Â")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#264;") = True Then
                    Try
                        Y = Y.Replace("?", "Ĉ")
                    Catch ex As Exception
                    End Try

                    Try
                        Y = Y.Replace("�", "Ĉ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#202;") = True Then
                    Try
                        Y = Y.Replace("?", "Ê")
                    Catch ex As Exception
                    End Try

                    Try
                        Y = Y.Replace("�", "Ê")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#284;") = True Then
                    Try
                        Y = Y.Replace("?", "Ĝ")
                    Catch ex As Exception
                    End Try

                    Try
                        Y = Y.Replace("�", "Ĝ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#292;") = True Then
                    Try
                        Y = Y.Replace("?", "Ĥ")
                    Catch ex As Exception
                    End Try

                    Try
                        Y = Y.Replace("�", "Ĥ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#206;") = True Then
                    Try
                        Y = Y.Replace("?", "Î")
                    Catch ex As Exception
                    End Try

                    Try
                        Y = Y.Replace("�", "Î")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#308;") = True Then
                    Try
                        Y = Y.Replace("?", "Ĵ")
                    Catch ex As Exception
                    End Try
                    Try
                        Y = Y.Replace("�", "Ĵ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#212;") = True Then
                    Try
                        Y = Y.Replace("?", "Ô")
                    Catch ex As Exception
                    End Try

                    Try
                        Y = Y.Replace("�", "Ô")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#348;") = True Then
                    Try
                        Y = Y.Replace("?", "Ŝ")
                    Catch ex As Exception
                    End Try

                    Try
                        Y = Y.Replace("�", "Ŝ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#219;") = True Then
                    Try
                        Y = Y.Replace("?", "Û")
                    Catch ex As Exception
                    End Try

                    Try
                        Y = Y.Replace("�", "Û")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#372;") = True Then
                    Try
                        Y = Y.Replace("?", "Ŵ")
                    Catch ex As Exception
                    End Try

                    Try
                        Y = Y.Replace("�", "Ŵ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#374;") = True Then
                    Try
                        Y = Y.Replace("?", "Ŷ")
                    Catch ex As Exception

                    End Try
                    Try
                        Y = Y.Replace("�", "Ŷ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#7824;") = True Then
                    Try
                        Y = Y.Replace("?", "Ẑ")
                    Catch ex As Exception
                    End Try
                    Try
                        Y = Y.Replace("�", "Ẑ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#226;") = True Then
                    Try
                        Y = Y.Replace("?", "â")
                    Catch ex As Exception
                    End Try
                    Try
                        Y = Y.Replace("�", "â")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#265;") = True Then
                    Try
                        Y = Y.Replace("?", "ĉ")
                    Catch ex As Exception
                    End Try
                    Try
                        Y = Y.Replace("�", "ĉ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#234;") = True Then
                    Try
                        Y = Y.Replace("?", "ê")
                    Catch ex As Exception
                    End Try
                    Try
                        Y = Y.Replace("�", "ê")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#285;") = True Then
                    Try
                        Y = Y.Replace("?", "ĝ")
                    Catch ex As Exception
                    End Try
                    Try
                        Y = Y.Replace("�", "ĝ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#293;") = True Then
                    Try
                        Y = Y.Replace("?", "ĥ")
                    Catch ex As Exception
                    End Try
                    Try
                        Y = Y.Replace("�", "ĥ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#238;") = True Then
                    Try
                        Y = Y.Replace("?", "î")
                    Catch ex As Exception
                    End Try
                    Try
                        Y = Y.Replace("�", "î")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#309;") = True Then
                    Try
                        Y = Y.Replace("?", "ĵ")
                    Catch ex As Exception
                    End Try
                    Try
                        Y = Y.Replace("�", "ĵ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#244;") = True Then
                    Try
                        Y = Y.Replace("?", "ô")
                    Catch ex As Exception
                    End Try
                    Try
                        Y = Y.Replace("�", "ô")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#349;") = True Then
                    Try
                        Y = Y.Replace("?", "ŝ")
                    Catch ex As Exception
                    End Try
                    Try
                        Y = Y.Replace("�", "ŝ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#251;") = True Then
                    Try
                        Y = Y.Replace("?", "û")
                    Catch ex As Exception
                    End Try

                    Try
                        Y = Y.Replace("�", "û")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#373;") = True Then
                    Try
                        Y = Y.Replace("?", "ŵ")
                    Catch ex As Exception
                    End Try
                    Try
                        Y = Y.Replace("�", "ŵ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#375;") = True Then
                    Try
                        Y = Y.Replace("?", "ŷ")
                    Catch ex As Exception
                    End Try

                    Try
                        Y = Y.Replace("�", "ŷ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#7825;") = True Then
                    Try
                        Y = Y.Replace("?", "ẑ")
                    Catch ex As Exception
                    End Try
                    Try
                        Y = Y.Replace("�", "ẑ")
                    Catch ex As Exception
                    End Try
                Else
                    ' When the name has no accented reference, every "?" in the whole response is
                    ' removed, not only those in the ledger's name.
                    Y = Y.Replace("?", "")
                End If

                ' An empty ENVELOPE counts as no data for this ledger. Validation is set to "Yes"
                ' and the loop moves to the next ledger without creating the temporary sheet.
                If Y.Contains("<ENVELOPE></ENVELOPE>") Then

                    Validation = "Yes"
                    Continue For


                Else
                    ' For a non-empty response Validation becomes "No". HttpReplace is called here
                    ' and again after this Try, and any failure is ignored both times.
                    Validation = "No"
                    Try
                        HttpReplace()


                    Catch ex As Exception

                    End Try

                End If
            Catch ex As Exception

                ' Any exception in the request and repair step lands here, including a Nothing
                ' response. The user is told, and the next ledger is tried, so one failing ledger
                ' does not stop the rest.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("No response received from Tally", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                EndProgressBar()
                Continue For
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            Dim TmpData As String = Nothing
            TmpData = RTxt_XML.Text


            TmpData = Y


            ' Clipboard.SetText throws on a Nothing or empty string, so the text is copied only
            ' when there is some.
            If Not String.IsNullOrEmpty(TmpData) Then Clipboard.SetText(TmpData)
            ' Worksheets.Add with After set to the active sheet inserts a sheet after it and makes
            ' the new sheet active. That new sheet is the one ActiveSheet.Delete removes later in
            ' the same iteration.
            Dim objWorkSheet1 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(Type.Missing, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Try

                Try
                    ' Carriage returns and line feeds become spaces, so the tag patterns below can
                    ' be matched on a single line.
                    TmpData = TmpData.Replace(vbCr, " ")
                Catch ex As Exception

                End Try
                Try
                    TmpData = TmpData.Replace(vbLf, " ")
                Catch ex As Exception

                End Try


                ' Empty date elements are dropped because the row loop counts rows by DSPVCHDATE
                ' nodes and reads every other list at the same index. An empty date node would add
                ' a position to that count.
                If TmpData.Contains("<DSPVCHDATE></DSPVCHDATE>") = True Then
                    TmpData = TmpData.Replace("<DSPVCHDATE></DSPVCHDATE>", "")
                End If
                If TmpData.Contains("</DSPVCHCRAMT>") = True Then
                    ' An empty VCHLEDNARREXPLOSION element is placed after every closing
                    ' credit-amount tag, so an entry that lacked one now has one.
                    TmpData = TmpData.Replace("</DSPVCHCRAMT>", "</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>")
                End If


                ' Where a real VCHLEDNARREXPLOSION already followed the credit amount, separated
                ' by exactly six spaces, the empty element just inserted is removed again, leaving
                ' one per entry. With any other run of whitespace between them, both elements
                ' stay.
                If TmpData.Contains("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>") = True Then
                    TmpData = TmpData.Replace("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>", "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>")
                End If
            Catch ex As Exception

            End Try
            Y = TmpData

            Try
                ' Every double-quote character in the text is removed, wherever it appears.
                Y = Y.Replace("""", "").Trim()

            Catch ex As Exception

            End Try
            Try
                Clipboard.Clear()
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' This deletes the active sheet, which is the one added earlier in this iteration.
                ' DisplayAlerts is set off again just before it so Excel asks no confirmation.
                Globals.ThisAddIn.Application.ActiveSheet.Delete()


            Catch ex As Exception

            End Try
            EndProgressBar()
            ' The message shows the name in its escaped form, such as "&amp;" instead of "&".
            WINCER_PF.processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")
            ' In Visual Basic, comparing a String to Nothing with = is also True for the empty
            ' string. Both a null and an empty response therefore skip the regex step.
            If Y = Nothing Then
                EndProgressBar()
            Else
                Try
                    Dim Response = Y
                    ' Encoded line breaks and "&quot;" entities are removed so they do not reach
                    ' the grid text.
                    Dim r As System.Text.RegularExpressions.Regex = New System.Text.RegularExpressions.Regex("&#13;&#10;|&#10;|&#13;|&quot;", System.Text.RegularExpressions.RegexOptions.Compiled)
                    Dim result As String = r.Replace(Response, "")
                    Y = result
                Catch ex As Exception

                End Try
            End If

            Try
                ' Chr(5) is a control character that XML 1.0 does not allow, so it is replaced by
                ' a space before the text is parsed.
                Y = Y.Replace(Chr(5), " ")
            Catch ex As Exception

            End Try
            Try
                Dim xml As New XmlDocument
                ' With no resolver, loading does not fetch any external DTD or entity the text may
                ' refer to.
                xml.XmlResolver = Nothing
                Try
                    ' When the text does not parse, GetNewXMLFile is called with it and a fixed
                    ' file under pfFolderPath is loaded instead. That file is deleted near the end
                    ' of the method, in the branch that writes rows. If the second load also
                    ' fails, control goes to the outer catch, which warns that the ledger could
                    ' not be read completely.
                    xml.Load(New StringReader(Y))
                Catch ex As Exception
                    GetNewXMLFile(Y)
                    xml.Load(pfFolderPath + "\WINCER\T_CAAT\test_Db.XML")
                End Try
                Try
                    Y = Y.Replace("&amp:", "&")
                Catch ex As Exception

                End Try
                Dim nodeList As XmlNodeList
                ' The absolute path matches the document element only when it is named ENVELOPE,
                ' so the loop below runs once or not at all. When it does not run, no rows are
                ' added for this ledger.
                nodeList = xml.DocumentElement.SelectNodes("/ENVELOPE")
                Dim DSPVCHDATE As String = Nothing
                ' The six lists are parallel: position x in each describes the same voucher line.
                ' They are created anew for each ledger, so nothing carries over from the previous
                ' one.
                Dim DSPVCHDATEArray As New ArrayList
                Dim DSPVCHLEDACCOUNT As String = Nothing
                Dim DSPVCHLEDACCOUNTArray As New ArrayList
                Dim DSPVCHTYPE As String = Nothing
                Dim DSPVCHTYPEArray As New ArrayList
                Dim DSPEXPLVCHNUMBER As String = Nothing
                Dim DSPEXPLVCHNUMBERArray As New ArrayList
                Dim DSPVCHDRAMT As String = Nothing
                Dim DSPVCHDRAMTArray As New ArrayList
                Dim DSPVCHCRAMT As String = Nothing
                Dim DSPVCHCRAMTArray As New ArrayList


                For Each Parentnode As XmlNode In nodeList
                    Dim sCount As Integer = 0
                    ' SelectNodes with a bare element name returns only the direct children of
                    ' ENVELOPE, in document order.
                    Dim nodeListDSPVCHDATE = Parentnode.SelectNodes("DSPVCHDATE")
                    For Each Node1 As XmlNode In nodeListDSPVCHDATE
                        Try
                            DSPVCHDATE = Node1.InnerText
                            ' The date is stored as text inside a wrapper, so "x" becomes
                            ' "CDate('x')". The wrapper is stripped from column A of the sheet
                            ' after the paste.
                            DSPVCHDATE = "CDate(" & "'" & DSPVCHDATE & "'" & ")"

                            DSPVCHDATEArray.Add(DSPVCHDATE)
                        Catch ex As Exception

                        End Try

                    Next
                    Dim nodeListDSPVCHLEDACCOUNT = Parentnode.SelectNodes("DSPVCHLEDACCOUNT")
                    For Each Node1 As XmlNode In nodeListDSPVCHLEDACCOUNT
                        Try
                            DSPVCHLEDACCOUNT = Node1.InnerText
                            DSPVCHLEDACCOUNTArray.Add(DSPVCHLEDACCOUNT)
                        Catch ex As Exception

                        End Try

                    Next
                    Dim nodeListDSPVCHTYPE = Parentnode.SelectNodes("DSPVCHTYPE")
                    For Each Node1 As XmlNode In nodeListDSPVCHTYPE
                        Try
                            If Node1.InnerText <> "" Then
                                DSPVCHTYPE = (Node1.InnerText)


                            Else
                                ' An empty type is stored as "-" so the list still gets one entry
                                ' for that node and stays aligned with the others.
                                DSPVCHTYPE = "-"
                            End If
                            DSPVCHTYPEArray.Add(DSPVCHTYPE)

                        Catch ex As Exception

                        End Try
                    Next
                    Dim nodeListDSPEXPLVCHNUMBER = Parentnode.SelectNodes("DSPEXPLVCHNUMBER")
                    For Each Node1 As XmlNode In nodeListDSPEXPLVCHNUMBER
                        Try
                            If Node1.InnerText <> "" Then
                                DSPEXPLVCHNUMBER = Node1.InnerText
                                ' The first six characters are dropped, then the value is trimmed
                                ' and its last character cut. For example, "abcdef45)" becomes
                                ' "45)" and then "45". The length for the last cut is taken after
                                ' Trim. A value shorter than six characters throws, and no item is
                                ' added for that node.
                                DSPEXPLVCHNUMBER = DSPEXPLVCHNUMBER.Remove(0, 6)
                                DSPEXPLVCHNUMBER = DSPEXPLVCHNUMBER.Trim().Remove(DSPEXPLVCHNUMBER.Trim().Length - 1)
                            Else
                                DSPEXPLVCHNUMBER = "-"
                            End If
                            DSPEXPLVCHNUMBERArray.Add(DSPEXPLVCHNUMBER)

                        Catch ex As Exception

                        End Try
                    Next
                    Dim nodeListDSPVCHDRAMT = Parentnode.SelectNodes("DSPVCHDRAMT")
                    For Each Node1 As XmlNode In nodeListDSPVCHDRAMT
                        Try
                            DSPVCHDRAMT = Node1.InnerText
                            ' Every hyphen is removed, so a debit shown as "-2500.00" is stored as
                            ' "2500.00". Credit amounts are kept as they come.
                            DSPVCHDRAMT = DSPVCHDRAMT.Replace("-", "")
                            DSPVCHDRAMTArray.Add(DSPVCHDRAMT)

                        Catch ex As Exception

                        End Try
                    Next
                    Dim nodeListDSPVCHCRAMT = Parentnode.SelectNodes("DSPVCHCRAMT")
                    For Each Node1 As XmlNode In nodeListDSPVCHCRAMT
                        Try
                            DSPVCHCRAMT = Node1.InnerText
                            DSPVCHCRAMTArray.Add(DSPVCHCRAMT)

                        Catch ex As Exception

                        End Try
                    Next

                    ' Rows are counted by date nodes, and each other list is read at the same
                    ' index x. Where a list is shorter, its Try leaves that cell empty.
                    For x As Integer = 0 To nodeListDSPVCHDATE.Count - 1


                        ' Only lines whose type is exactly "Jrnl" become grid rows. This check
                        ' sits outside the per-cell Try blocks, so an index past the end of the
                        ' type list throws to the outer catch. That catch warns and skips the rest
                        ' of this ledger, and rows already added stay.
                        If DSPVCHTYPEArray(x).ToString = "Jrnl" Then


                            DGV_LedVch_Summary.Rows.Add()
                            Try
                                ' Each cell is set in its own Try, so one missing value leaves
                                ' that cell empty without losing the row.
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(0).Value = DSPVCHDATEArray(x)
                            Catch ex As Exception

                            End Try
                            Try
                                ' Character references such as "&amp;" and "&#194;" are turned back for display.
                                Ledger = System.Net.WebUtility.HtmlDecode(Ledger)
                                ' Cell index 1 holds the ledger name, the same for every row of
                                ' this ledger. The grid's cells 0 to 6 land in sheet columns A to
                                ' G: date, ledger, account, type, voucher number, debit and
                                ' credit.
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(1).Value = Ledger
                            Catch ex As Exception

                            End Try
                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(2).Value = DSPVCHLEDACCOUNTArray(x)
                            Catch ex As Exception

                            End Try
                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(3).Value = DSPVCHTYPEArray(x)
                            Catch ex As Exception

                            End Try
                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(4).Value = DSPEXPLVCHNUMBERArray(x)
                            Catch ex As Exception

                            End Try
                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(5).Value = DSPVCHDRAMTArray(x)
                            Catch ex As Exception

                            End Try
                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(6).Value = DSPVCHCRAMTArray(x)
                            Catch ex As Exception

                            End Try
                        Else
                            Continue For
                        End If
                    Next

                Next

            Catch ex As Exception

                ' Reached when parsing or filling the grid throws. After the warning, the loop
                ' continues with the next ledger.
                EndProgressBar()
                MessageBox.Show("Transactions of " & Ledger & " could not be read completely", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
        Next

        GFName = "RcptCashBankTrans"

        ' When no ledger produced a grid row, a sheet saying "No Records Found" is created instead
        ' of the data sheet.
        If DGV_LedVch_Summary.RowCount = 0 Then


            Try


                Dim objWorkSheet11 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(Type.Missing, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                Dim MValue1 As String = "RcptCashBankTrans"
                Try
                    ' The sheet name comes from ListOfSheetNames for the key "RcptCashBankTrans".
                    ' If that call or the rename throws, the sheet keeps its default name.
                    SheetFileName = ListOfSheetNames(MValue1)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
                Catch
                End Try
                ' The whole sheet is selected here, so the bold font set below applies to every
                ' cell, not only A1.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                Globals.ThisAddIn.Application.Selection.ClearContents()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "No Records Found"
                Globals.ThisAddIn.Application.Selection.Font.Bold = True
                Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' Exit Sub skips the header freeze, formatting, sorting and final filter. It is
                ' reached only when the steps above succeed; if one of them throws, the method
                ' continues into the steps below with an empty grid.
                Exit Sub

            Catch ex As Exception

            End Try

        Else
            ' Validation is set to "No" before the sheet is written. The branch test that follows
            ' FreezeHeaderRow reads it again.
            Validation = "No"
            Dim objWorkSheet1 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(Type.Missing, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim MValue1 As String = "RcptCashBankTrans"
            Try
                SheetFileName = ListOfSheetNames(MValue1)
                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
            Catch ex As Exception
            End Try
            Try
                Delimiters()
            Catch ex As Exception

            End Try

            Dim jj As Integer = 0
            For jj = 0 To DGV_LedVch_Summary.Columns.Count - 1
                ' Row 1 receives the grid's column header texts, one per column, starting at
                ' column A because Excel cell indexes start at 1.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, jj + 1) = DGV_LedVch_Summary.Columns(jj).HeaderText.ToString
            Next
            Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            With xlWorkSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True

                ' Header text is left out of the copy because row 1 already holds the headers.
                DGV_LedVch_Summary.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText

                DGV_LedVch_Summary.SelectAll()
                ' GetClipboardContent on all selected cells gives tab-separated text with one line
                ' per row, and Excel splits it into cells on paste.
                Dim clipboardContent As String = TryCast(DGV_LedVch_Summary.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(clipboardContent, TextDataFormat.UnicodeText)
                ' The paste target starts at A2 and ends at row RowCount + 1, since row 1 holds
                ' the headers. With 10 grid rows it ends on row 11, in the column that
                ' ConvertToLetter gives for the column count.
                .Range("A2:" & ConvertToLetter(DGV_LedVch_Summary.ColumnCount) & CStr(DGV_LedVch_Summary.RowCount + 1), misValue).Select()
                .Paste()
                Clipboard.Clear()
            End With
            releaseObject1(xlWorkSheet)
            With Globals.ThisAddIn.Application.ActiveSheet.Tab
                .ColorIndex = 33
            End With
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            ' With row 2 selected, FreezePanes keeps row 1 visible while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            ' Each used column wider than 80 is capped at 80 and set to wrap text. A width of 120
            ' becomes 80 with wrapping, while a width of 50 is left as it is.
            For I As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, I + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, I + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, I + 1).select()
            Next
        End If
        Call FreezeHeaderRow()

        ' An empty grid reaches this test only when the no-records steps threw before Exit Sub.
        ' The first branch only strips the date wrapper, while the other branch also aligns,
        ' styles, sorts and deletes the fallback XML file.
        If DGV_LedVch_Summary.RowCount = 0 Or Validation = "Yes" Then
            Try


                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
                ' Removing both parts of the wrapper turns "CDate('x')" in column A back into "x".
                Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

            Catch ex As Exception

            End Try
        Else


            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
            Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Try
                HormoniseColName()
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                ' AutoFilter with no arguments, called on A1, toggles the filter for the current
                ' region.
                Globals.ThisAddIn.Application.Selection.AutoFilter()

            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Select()
            Try
                ' Column alignment: A (date) right, B and C (ledger and account) left, D to F
                ' right, and G left.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.Select()

                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Range("D2:F2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.Select()

                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Select()

            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").EntireColumn.Select()
                ' Columns F and G hold the debit and credit amounts, so they get the Comma number
                ' style.
                Globals.ThisAddIn.Application.Selection.Style = "Comma"

            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Select()
            Catch ex As Exception

            End Try
            Try

                ' Every row with a blank cell in column D, the voucher type column, is deleted.
                ' When there are no blank cells, SpecialCells throws and the catch leaves the
                ' sheet unchanged.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("D").SpecialCells(Excel.XlCellType.xlCellTypeBlanks).EntireRow.Delete()
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Select()

            Catch ex As Exception

            End Try
            Try


                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' The sort is defined on the sheet named by LedgerName1. It keys on date (A), then
                ' type (D), then voucher number (E), all ascending. If no sheet has that name, the
                ' exception is caught and no sort takes place.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Clear()

                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("A2:A1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("D2:D1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("E2:E1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)

                With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort
                    ' The sort range covers the whole sheet, and Header = xlYes keeps row 1 in
                    ' place.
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
                ' Removes the fallback XML file that is loaded when parsing from text fails. When
                ' the file does not exist, nothing happens.
                If File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & "test_Db.XML") Then
                    File.Delete(pfFolderPath & "\WINCER\T_CAAT\" & "test_Db.XML")
                End If
            Catch ex As Exception

            End Try
        End If

        ' UsedRange.Rows.Count serves as the last row number. That holds while the used range
        ' starts at row 1, which it does here because A1 holds a header.
        Dim lastRow As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count

        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' This AutoFilter call toggles the filter, so its state afterwards depends on whether
            ' the filter was already on. The next step applies a filter to A1:G either way.
            Globals.ThisAddIn.Application.Selection.AutoFilter()
            Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & CStr(lastRow) & "").Select()
            ' Field 7 is column G, the credit amount, and the criterion "=" matches blank cells.
            ' Only rows without a credit amount stay visible.
            Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$G$" & CStr(lastRow) & "").AutoFilter(Field:=7, Criteria1:="=")
            ' Deleting the selected rows 2 to lastRow while the filter is on removes the visible
            ' rows, which are those with a blank credit. ShowAllData then shows the rows that
            ' remain.
            Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlUp)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.ActiveSheet.ShowAllData()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' The debit column F is deleted, so credit moves from G into F and is renamed
            ' "Amount". A row with credit 1200 and no debit ends with 1200 under Amount. A row
            ' with debit 500 and no credit was already removed by the filter step.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("F:F").Delete()
            Globals.ThisAddIn.Application.ActiveSheet.Range("F1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Amount"
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

        Catch ex As Exception

        End Try


    End Sub
End Class
