' Pulls voucher lines for each loan-repayment ledger from an accounting server and builds a
' formatted Excel worksheet from them. For each name in Ary_LoansRepaymentsLedgers, the name is
' escaped for XML and placed in the RequestXML export request. The reply from
' Response_TallyRequest is repaired, cleaned and parsed, and its voucher fields are appended as
' rows to the DGV_LedVch_Summary grid. After every ledger is processed, the grid is pasted into a
' new sheet named through ListOfSheetNames, or a "No Records Found" sheet is made. The method
' relies on the class fields Ledger, RequestXML and Validation, which are rewritten for each
' ledger.
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Xml

Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.VisualBasic
Imports System.Windows.Forms
Imports System.Reflection
Imports PRISAREX_PF

Partial Public Class Frm_LedgerScrutiny_3
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Rows from every ledger accumulate in one grid, so the sheet built at the end holds all
    ''' selected ledgers together. The date range for each request comes from Dtp_StartDate_Ext and
    ''' Dtp_EndDate_Ext.
    ''' </summary>
    Private Sub LoansRepayments4LedgerOption()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' The data source is cleared before Rows.Clear because a DataGridView throws
        ' InvalidOperationException when Rows.Clear is called on a bound grid. Clearing also keeps
        ' rows from an earlier run out of this sheet.
        DGV_LedVch_Summary.DataSource = Nothing
        DGV_LedVch_Summary.Rows.Clear()
        STartProgressBar()
        Dim MydataXml As String = Nothing
        ' RequestXML is a class field that is rebuilt for every ledger inside the loop.
        RequestXML = Nothing


        ' A ledger adds no rows, and the loop moves to the next name, when its reply is an empty
        ' ENVELOPE, when the request or reply handling throws, or when its XML cannot be loaded.
        For Each lrf4_Ledger In Ary_LoansRepaymentsLedgers
            ' Ledger holds the escaped form until column B is filled, where it is decoded again.
            ' The progress message below shows the escaped form.
            Ledger = lrf4_Ledger.ToString
            ' Each check below runs in turn, so every listed character found is rewritten in each
            ' ledger name. The & check comes first because the name is placed inside an XML
            ' element at 216. A bare & would make the request unparsable.
            If Ledger.Contains("&") Then
                Try
                    Ledger = Ledger.Replace("&", "&amp;")
                Catch ex As Exception

                End Try
            End If
            ' Double quotes are removed from the name rather than escaped, so neither the request
            ' nor column B contains them.
            If Ledger.Contains("""") Then
                Try
                    Ledger = Ledger.Replace("""", "")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("Â") Then
                ' Each accented letter is sent as its numeric character reference. For example, Â
                ' is U+00C2, which is 194, so it is sent as &#194;.
                Try
                    Ledger = Ledger.Replace("Â", "&#194;")
                Catch ex As Exception

                End Try
            End If
            ' Letters above U+00FF follow the same scheme. Ĉ is U+0108, which is 264, so it is
            ' sent as &#264;. Ẑ is U+1E90, which is 7824.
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
            ' The lowercase forms follow the same way. For the Latin-1 letters the code is 32
            ' higher, so â is 226 against 194 for Â. For the others it is one higher, so ĉ is 265
            ' against 264.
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
            ' This Else belongs only to the ẑ check, so it leaves the name as it is and does not
            ' undo the earlier replacements.
            If Ledger.Contains("ẑ") Then
                Try
                    Ledger = Ledger.Replace("ẑ", "&#7825;")
                Catch ex As Exception

                End Try
            Else
                Ledger = Ledger
            End If
            Try
                ' The envelope asks for the Ledger Vouchers report as XML for the one ledger in
                ' LEDGERNAME. The TDL block changes that report to expand voucher numbers, leave
                ' narrations out and use the picker range. Day and month are not zero-padded, so
                ' the 5th day of the 3rd month is sent as 5/3/ followed by the four-digit year.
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

                MydataXml = Nothing
                ' The call takes no arguments, and RequestXML was set just above, so that
                ' assignment has to stay before this call. If the call returns Nothing, the
                ' Replace calls below throw NullReferenceException, and the outer Catch shows the
                ' no-response message.
                MydataXml = Response_TallyRequest()
                ' The ledger name still holds the numeric reference written in the branches above.
                ' That tells which accented character was sent, so "?" and U+FFFD in the response
                ' are mapped back to it. Only one character is handled per ledger.
                If Ledger.Contains("&#194;") Then
                    Try
                        MydataXml = MydataXml.Replace("?", "Â")
                    Catch ex As Exception

                    End Try
                    Try
                        MydataXml = MydataXml.Replace("�", "Â")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#264;") Then
                    Try
                        MydataXml = MydataXml.Replace("?", "Ĉ")
                    Catch ex As Exception

                    End Try
                    Try
                        MydataXml = MydataXml.Replace("�", "Ĉ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#202;") Then
                    Try
                        MydataXml = MydataXml.Replace("?", "Ê")
                    Catch ex As Exception

                    End Try
                    Try
                        MydataXml = MydataXml.Replace("�", "Ê")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#284;") Then
                    Try
                        MydataXml = MydataXml.Replace("?", "Ĝ")
                    Catch ex As Exception

                    End Try
                    Try
                        MydataXml = MydataXml.Replace("�", "Ĝ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#292;") Then
                    Try
                        MydataXml = MydataXml.Replace("?", "Ĥ")
                    Catch ex As Exception

                    End Try
                    Try
                        MydataXml = MydataXml.Replace("�", "Ĥ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#206;") Then
                    Try
                        MydataXml = MydataXml.Replace("?", "Î")
                    Catch ex As Exception

                    End Try
                    Try
                        MydataXml = MydataXml.Replace("�", "Î")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#308;") Then
                    Try
                        MydataXml = MydataXml.Replace("?", "Ĵ")
                    Catch ex As Exception

                    End Try
                    Try
                        MydataXml = MydataXml.Replace("�", "Ĵ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#212;") Then
                    Try
                        MydataXml = MydataXml.Replace("?", "Ô")
                    Catch ex As Exception

                    End Try
                    Try
                        MydataXml = MydataXml.Replace("�", "Ô")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#348;") Then
                    Try
                        MydataXml = MydataXml.Replace("?", "Ŝ")
                    Catch ex As Exception

                    End Try
                    Try
                        MydataXml = MydataXml.Replace("�", "Ŝ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#219;") Then
                    Try
                        MydataXml = MydataXml.Replace("?", "Û")
                    Catch ex As Exception

                    End Try
                    Try
                        MydataXml = MydataXml.Replace("�", "Û")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#372;") Then
                    Try
                        MydataXml = MydataXml.Replace("?", "Ŵ")
                    Catch ex As Exception

                    End Try
                    Try
                        MydataXml = MydataXml.Replace("�", "Ŵ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#374;") Then
                    Try
                        MydataXml = MydataXml.Replace("?", "Ŷ")
                    Catch ex As Exception

                    End Try
                    Try
                        MydataXml = MydataXml.Replace("�", "Ŷ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#7824;") Then
                    Try
                        MydataXml = MydataXml.Replace("?", "Ẑ")
                    Catch ex As Exception

                    End Try
                    Try
                        MydataXml = MydataXml.Replace("�", "Ẑ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#226;") Then
                    Try
                        MydataXml = MydataXml.Replace("?", "â")
                    Catch ex As Exception

                    End Try
                    Try
                        MydataXml = MydataXml.Replace("�", "â")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#265;") Then
                    Try
                        MydataXml = MydataXml.Replace("?", "ĉ")
                    Catch ex As Exception

                    End Try
                    Try
                        MydataXml = MydataXml.Replace("�", "ĉ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#234;") Then
                    Try
                        MydataXml = MydataXml.Replace("?", "ê")
                    Catch ex As Exception

                    End Try
                    Try
                        MydataXml = MydataXml.Replace("�", "ê")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#285;") Then
                    Try
                        MydataXml = MydataXml.Replace("?", "ĝ")
                    Catch ex As Exception

                    End Try
                    Try
                        MydataXml = MydataXml.Replace("�", "ĝ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#293;") Then
                    Try
                        MydataXml = MydataXml.Replace("?", "ĥ")
                    Catch ex As Exception

                    End Try
                    Try
                        MydataXml = MydataXml.Replace("�", "ĥ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#238;") Then
                    Try
                        MydataXml = MydataXml.Replace("?", "î")
                    Catch ex As Exception

                    End Try
                    Try
                        MydataXml = MydataXml.Replace("�", "î")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#309;") Then
                    Try
                        MydataXml = MydataXml.Replace("?", "ĵ")
                    Catch ex As Exception

                    End Try
                    Try
                        MydataXml = MydataXml.Replace("�", "ĵ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#244;") Then
                    Try
                        MydataXml = MydataXml.Replace("?", "ô")
                    Catch ex As Exception

                    End Try
                    Try
                        MydataXml = MydataXml.Replace("�", "ô")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#349;") Then
                    Try
                        MydataXml = MydataXml.Replace("?", "ŝ")
                    Catch ex As Exception

                    End Try
                    Try
                        MydataXml = MydataXml.Replace("�", "ŝ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#251;") Then
                    Try
                        MydataXml = MydataXml.Replace("?", "û")
                    Catch ex As Exception

                    End Try
                    Try
                        MydataXml = MydataXml.Replace("�", "û")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#373;") Then
                    Try
                        MydataXml = MydataXml.Replace("?", "ŵ")
                    Catch ex As Exception

                    End Try
                    Try
                        MydataXml = MydataXml.Replace("�", "ŵ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#375;") Then
                    Try
                        MydataXml = MydataXml.Replace("?", "ŷ")
                    Catch ex As Exception

                    End Try
                    Try
                        MydataXml = MydataXml.Replace("�", "ŷ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#7825;") Then
                    Try
                        MydataXml = MydataXml.Replace("?", "ẑ")
                    Catch ex As Exception

                    End Try
                    Try
                        MydataXml = MydataXml.Replace("�", "ẑ")
                    Catch ex As Exception

                    End Try
                Else
                    ' If the name had none of the listed letters, every "?" in the whole reply is
                    ' deleted, not only the ones in names. U+FFFD characters are left in place on
                    ' this path.
                    MydataXml = MydataXml.Replace("?", "")
                End If

                ' An empty ENVELOPE means the ledger has no vouchers in the range. Continue For
                ' skips parsing for it. Validation is a field, so after the loop it keeps the
                ' value set for the last ledger that reached this check.
                If MydataXml.Contains("<ENVELOPE></ENVELOPE>") Then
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
                ' This runs when building the request, fetching the reply or the character repair
                ' throws. ScreenUpdating is turned back on so the message box is visible, and the
                ' ledger is skipped.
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

            Dim test As String = Nothing
            test = RTxt_XML.Text
            ' test ends up holding the reply, and the text box value read just above is replaced.
            ' Clipboard.SetText throws on a null or empty string, which is why the check comes
            ' first.
            test = MydataXml
            If Not String.IsNullOrEmpty(test) Then Clipboard.SetText(test)
            ' Worksheets.Add makes the new sheet active. That is why ActiveSheet.Delete further
            ' down removes this same sheet.
            Dim oSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

            Try
                Try
                    ' CR and LF become spaces, so the whole reply is on one line before the
                    ' literal tag patterns below are matched.
                    test = test.Replace(vbCr, " ")
                Catch ex As Exception

                End Try
                Try
                    test = test.Replace(vbLf, " ")
                Catch ex As Exception

                End Try

                ' Empty date elements are removed because the number of grid rows is taken from
                ' the count of DSPVCHDATE nodes. An empty one would add a row with no date.
                If test.Contains("<DSPVCHDATE></DSPVCHDATE>") Then
                    test = test.Replace("<DSPVCHDATE></DSPVCHDATE>", "")
                End If

                If test.Contains("</DSPVCHCRAMT>") Then
                    ' Every closing credit-amount tag gets an empty VCHLEDNARREXPLOSION after it.
                    ' The next step removes that inserted element where a real one already follows
                    ' after exactly six spaces, so each credit amount ends up followed by one
                    ' narration element.
                    test = test.Replace("</DSPVCHCRAMT>", "</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>")
                End If

                If test.Contains("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>") Then
                    test = test.Replace("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>", "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>")
                End If
            Catch ex As Exception

            End Try
            MydataXml = test
            Try
                ' All double quotes are removed from the whole reply text, not only from element
                ' values.
                MydataXml = MydataXml.Replace("""", "").Trim
            Catch ex As Exception

            End Try

            Try
                Clipboard.Clear()
            Catch ex As Exception

            End Try


            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' Alerts are switched off again so that Excel does not ask for confirmation before
                ' deleting the sheet.
                Globals.ThisAddIn.Application.ActiveSheet.Delete()
            Catch ex As Exception

            End Try
            EndProgressBar()
            processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")


            ' In Visual Basic, comparing a String to Nothing with = is also True for "", so an
            ' empty reply skips the regex clean-up as well.
            If MydataXml = Nothing Then
                EndProgressBar()
            Else

                Try
                    Dim Str As String = MydataXml
                    ' Encoded CR, LF and &quot; are removed, so text values come out on one line
                    ' without quote entities.
                    Dim Reg As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    Dim newStr As String = Reg.Replace(Str, "")
                    MydataXml = newStr
                Catch ex As Exception

                End Try


            End If
            Try
                ' Character 5 is not allowed in XML 1.0, so XmlDocument.Load would throw if it
                ' were still in the text.
                MydataXml = MydataXml.Replace(Chr(5), " ")
            Catch ex As Exception

            End Try
            Try
                Dim xmlDoc As XmlDocument = New XmlDocument()
                Try
                    ' If the text does not parse, GetNewXMLFile is handed the text and the
                    ' document is loaded from test_Db.XML under pfFolderPath instead. If that load
                    ' also throws, the outer Catch ends this ledger without adding rows.
                    xmlDoc.Load(New StringReader(MydataXml))
                Catch ex As Exception
                    GetNewXMLFile(MydataXml)
                    xmlDoc.Load(pfFolderPath & "\PRISAREX\T_CAAT\" & "test_Db.XML")
                End Try
                Try
                    MydataXml = MydataXml.Replace("&amp:", "&")
                Catch ex As Exception

                End Try
                ' The absolute path returns the root element only when it is named ENVELOPE. The
                ' loop below therefore runs once per reply, or not at all for any other root name.
                Dim List_Node As XmlNodeList = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE")

                Dim node_data As String = Nothing
                Dim ary_node_data As New ArrayList
                Dim node_data_dat As String = Nothing
                Dim ary_node_data_dat As New ArrayList
                Dim node_data_Type As String = Nothing
                Dim ary_node_data_Type As New ArrayList
                Dim node_data_vnum As String = Nothing
                Dim ary_node_data_vnum As New ArrayList
                Dim node_data_amt As String = Nothing
                Dim ary_node_data_amt As New ArrayList
                Dim node_data_cramt As String = Nothing
                Dim ary_node_data_cramt1 As New ArrayList
                ' Each field type is gathered into its own list in document order, and row i joins
                ' the i-th entry of every list. For example, the third row pairs the third date
                ' with the third account, the third type and so on.
                For Each node As XmlNode In List_Node
                    Dim A As Integer = 0

                    Dim DSPVCHDATE As XmlNodeList = node.SelectNodes("DSPVCHDATE")
                    For Each nodeInfo As XmlNode In DSPVCHDATE
                        Try
                            node_data = nodeInfo.InnerText
                            ' The date is wrapped as CDate('…') here, and that wrapper is stripped
                            ' from column A on the sheet at the end.
                            node_data = "CDate('" & node_data & "')"
                            ary_node_data.Add(node_data)
                        Catch ex As Exception

                        End Try
                    Next
                    Dim DSPVCHLEDACCOUNT As XmlNodeList = node.SelectNodes("DSPVCHLEDACCOUNT")
                    For Each nodeInfo As XmlNode In DSPVCHLEDACCOUNT
                        Try
                            node_data_dat = nodeInfo.InnerText
                            ary_node_data_dat.Add(node_data_dat)
                        Catch ex As Exception

                        End Try
                    Next
                    Dim DSPVCHTYPE As XmlNodeList = node.SelectNodes("DSPVCHTYPE")

                    For Each nodeInfo As XmlNode In DSPVCHTYPE
                        Try
                            ' An empty type becomes "-", so only a missing type, not an empty one,
                            ' leaves a blank cell in column D.
                            If nodeInfo.InnerText <> "" Then
                                node_data_Type = nodeInfo.InnerText
                            Else
                                node_data_Type = "-"
                            End If

                            ary_node_data_Type.Add(node_data_Type)
                        Catch ex As Exception

                        End Try
                    Next
                    Dim DSPEXPLVCHNUMBER As XmlNodeList = node.SelectNodes("DSPEXPLVCHNUMBER")

                    For Each nodeInfo As XmlNode In DSPEXPLVCHNUMBER

                        Try
                            If nodeInfo.InnerText <> "" Then
                                node_data_vnum = nodeInfo.InnerText
                                ' The first six characters are dropped, then the trimmed rest
                                ' loses its last character. For example, "ABCDEF 45Z" becomes "
                                ' 45Z", then "45". Text shorter than six characters throws, the
                                ' exception is swallowed and nothing is added for that node.
                                node_data_vnum = node_data_vnum.Remove(0, 6)
                                node_data_vnum = node_data_vnum.Trim.Remove(node_data_vnum.Trim.Length - 1)
                            Else
                                node_data_vnum = "-"
                            End If
                            ary_node_data_vnum.Add(node_data_vnum)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim DSPVCHDRAMT As XmlNodeList = node.SelectNodes("DSPVCHDRAMT")
                    For Each nodeInfo As XmlNode In DSPVCHDRAMT
                        Try
                            node_data_amt = nodeInfo.InnerText
                            ' Every minus sign is removed, so "-1,500.00" is stored as "1,500.00".
                            ' Credit amounts below are kept as they are.
                            node_data_amt = node_data_amt.Replace("-", "")
                            ary_node_data_amt.Add(node_data_amt)
                        Catch ex As Exception

                        End Try
                    Next
                    Dim DSPVCHCRAMT As XmlNodeList = node.SelectNodes("DSPVCHCRAMT")

                    For Each nodeInfo As XmlNode In DSPVCHCRAMT
                        Try
                            node_data_cramt = nodeInfo.InnerText
                            ary_node_data_cramt1.Add(node_data_cramt)
                        Catch ex As Exception

                        End Try
                    Next
                    ' The row count comes from the date list only. When another list is shorter,
                    ' its index throws, the exception is swallowed and the cell stays empty. With
                    ' 5 dates and 4 types, the fifth row has a blank column D, and that row is
                    ' deleted on the sheet later.
                    Dim CheckInnerText As Integer = DSPVCHDATE.Count - 1

                    For i As Integer = 0 To CheckInnerText
                        ' The new row is added at the end, and RowCount - 1 addresses it in each
                        ' cell assignment below.
                        DGV_LedVch_Summary.Rows.Add()

                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(0).Value = ary_node_data(i)

                        Catch ex As Exception

                        End Try
                        Try
                            Ledger = System.Net.WebUtility.HtmlDecode(Ledger)
                            ' Column B shows the selected ledger name, with its character references (&amp;,
                            ' &#194; ...) turned back. Every row from one response gets the same name.
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(1).Value = Ledger
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(2).Value = ary_node_data_dat(i)


                        Catch ex As Exception

                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(3).Value = ary_node_data_Type(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(4).Value = ary_node_data_vnum(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(5).Value = ary_node_data_amt(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(6).Value = ary_node_data_cramt1(i)
                        Catch ex As Exception

                        End Try
                    Next
                Next
            Catch ex As Exception
                ' A failure while loading or reading the XML ends the progress bar. Rows already
                ' added for this ledger stay in the grid.
                EndProgressBar()
            End Try

        Next

        GFName = "LoanRepayments"

        ' With no rows, a "No Records Found" sheet is made and Exit Sub skips all the formatting
        ' below. That formatting only runs on this path if a step here throws first.
        If DGV_LedVch_Summary.RowCount = 0 Then
            Try
                Dim oSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                Dim m_varModName As String = "LoanRepayments"
                Try

                    ' If naming the sheet fails, the sheet keeps the default name Excel gave it.
                    SheetFileName = (ListOfSheetNames(m_varModName))

                    Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName

                Catch ex As Exception

                End Try

                ' The whole sheet is selected and cleared, so the bold setting below applies to
                ' that selection, not only to A1.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                Globals.ThisAddIn.Application.Selection.ClearContents()

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "No Records Found"
                Globals.ThisAddIn.Application.Selection.Font.Bold = True
                Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Exit Sub
            Catch ex As Exception

            End Try
        Else
            ' Validation is reset here, so the final branch after FreezeHeaderRow takes the full
            ' formatting path whenever grid rows exist.
            Validation = "No"
            Dim oSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

            Dim m_varModName As String = "LoanRepayments"
            Try
                SheetFileName = (ListOfSheetNames(m_varModName))
                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName

            Catch ex As Exception

            End Try
            Try
                Delimiters()
            Catch ex As Exception

            End Try
            Dim r As Integer = 0


            ' Excel columns start at 1, so grid column r goes to sheet column r + 1, and row 1
            ' holds the headers.
            For r = 0 To DGV_LedVch_Summary.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, r + 1) = DGV_LedVch_Summary.Columns(r).HeaderText.ToString
            Next
            Dim xlSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim missing As Object = System.Reflection.Missing.Value
            With xlSheet
                .Range("A1", missing).EntireRow.Font.Bold = True
                Dim x As String
                ' The grid is copied without headers as tab-separated Unicode text and pasted from
                ' A2. With 7 columns and 40 rows, the target range runs from row 2 to row 41, and
                ' its last column letter comes from ConvertToLetter.
                DGV_LedVch_Summary.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_LedVch_Summary.SelectAll()
                x = TryCast(DGV_LedVch_Summary.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(x, TextDataFormat.UnicodeText)
                .Range("A2:" & ConvertToLetter(DGV_LedVch_Summary.ColumnCount) & (DGV_LedVch_Summary.RowCount + 1), missing).Select()

                .Paste()
                Clipboard.Clear()
            End With
            ' The sheet reference is passed to releaseObject1 once the paste is done.
            releaseObject1(xlSheet)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            ' Any column that autofit made wider than 80 is capped at 80, and its text is set to
            ' wrap so long values stay readable.
            For A As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, A + 1).entirecolumn.select
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, A + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, A + 1).select
            Next

        End If
        FreezeHeaderRow()


        ' With rows present, Validation has just been set to "No", so this first branch is reached
        ' only when the no-records path threw before Exit Sub.
        If DGV_LedVch_Summary.RowCount = 0 Or Validation = "Yes" Then
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False

                Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
                ' Removing "CDate('" and "')" from column A leaves the bare date text. For
                ' example, CDate('x') becomes x.
                Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows _
                                         , MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)


                Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows _
                                        , MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

            Catch ex As Exception

            End Try
        Else

            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
            Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows _
                                     , MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)


            Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows _
                                    , MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

            Try
                HormoniseColName()
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Try
                ' The alignment follows the grid layout: A for the date, B and C for the ledger
                ' and account, D to F for type, number and debit, and G for credit.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Range("D2:F2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception

            End Try
            Try
                ' The Comma style applies to F and G, which hold the debit and credit amounts.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try
            Try

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception

            End Try

            Try
                ' Rows blank in column D are those whose type entry was missing for that index.
                ' SpecialCells raises an error when there are no blank cells, and the Catch
                ' absorbs it.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("D").SpecialCells(XlCellType.xlCellTypeBlanks).EntireRow.Delete()
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception

            End Try
            Try

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' The sort runs on the sheet named by LedgerName1 and orders by date, then type,
                ' then voucher number. If no sheet has that name, Worksheets() throws and the data
                ' stays in paste order.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Clear()
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("A2:A1048576"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("D2:D1048576"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("E2:E1048576"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort
                    .SetRange(Globals.ThisAddIn.Application.Range("A1:XFD1048576"))
                    .Header = XlYesNoGuess.xlYes
                    .MatchCase = False
                    .Orientation = Excel.Constants.xlBoth
                    .SortMethod = XlSortMethod.xlPinYin
                    .Apply()
                End With
            Catch ex As Exception

            End Try

            Try
                ' The fallback file written during XML loading is deleted only on this path, so
                ' after a no-records or failed run it stays on disk.
                If System.IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\" & "test_Db.XML") Then
                    System.IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\" & "test_Db.XML")
                End If
            Catch ex As Exception

            End Try
        End If



    End Sub

End Class
