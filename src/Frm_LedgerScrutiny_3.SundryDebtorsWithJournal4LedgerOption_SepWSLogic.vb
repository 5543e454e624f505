' Pulls the voucher register of each sundry-debtor ledger from Tally through its XML export
' envelope, and writes that ledger's journal entries to its own Excel worksheet. For each name in
' Ary_SundryDebtorsLedgers, the loop escapes the name for XML and builds RequestXML with the range
' from the two date pickers. It then reads the reply from GlobalVariable1.Response_TallyRequest,
' repairs accented letters and markup in the reply, and parses it with XmlDocument. Parallel lists
' of date, account, type, number, debit and credit are filled node by node, and only rows whose
' type is "Jrnl" reach DGV_LedVch_Summary. The grid is then copied through the clipboard onto a
' new sheet named after the ledger, which is formatted, filtered and sorted. Ledger, RequestXML,
' Validation and LedgerName1 are assigned here but not declared, so their values are shared with
' other members of the form and outlive each pass.
Imports System.IO
Imports System.Runtime.InteropServices
Imports Microsoft.Win32.TaskScheduler
Imports Microsoft.Office.Interop
Imports Microsoft.VisualStudio.Tools.Applications.Runtime
Imports System.Text.RegularExpressions
Imports System.Xml
Imports WINCER_PF

Partial Public Class Frm_LedgerScrutiny_3
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Ledgers are handled one at a time in list order. A ledger whose reply yields no journal rows
    ''' is passed over and the loop moves on. A missing reply, an error while filling the grid, or
    ''' the Validation = "Yes" branch near the end leaves the whole method instead, so the remaining
    ''' ledgers are not processed.
    ''' </summary>
    Private Sub SundryDebtorsWithJournal4LedgerOption_SepWSLogic()

        ' Screen updating and alerts are switched off for the run; alerts must be off so the
        ' worksheet deletions below do not stop to ask the user for confirmation.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        ' The data source is detached before clearing because a DataGridView bound to a data
        ' source rejects Rows.Clear and Rows.Add, and rows are added by hand further down.
        DGV_LedVch_Summary.DataSource = Nothing
        DGV_LedVch_Summary.Rows.Clear()

        STartProgressBar()

        Dim cvResponse As String = Nothing
        RequestXML = Nothing

        ' Each element is turned into text with ToString, so the list may hold any objects whose
        ' string form is the ledger name to request.
        Dim enumarator_ As IEnumerator = Ary_SundryDebtorsLedgers.GetEnumerator()
        Dim Array_Elements As Object
        Dim str As String
        While enumarator_.MoveNext()
            Array_Elements = enumarator_.Current
            Ledger = Array_Elements.ToString

            ' Each check below runs in turn, so every listed character found is rewritten.
            If Ledger.Contains("&") = True Then
                Try
                    ' The ampersand must be escaped before the accented letters, otherwise the "&"
                    ' of each inserted reference such as "&#194;" would itself be turned into
                    ' "&amp;#194;" and the name would reach Tally garbled.
                    Ledger = Ledger.Replace("&", "&amp;")
                Catch ex5 As Exception

                End Try

            End If
            If Ledger.Contains(ControlChars.Quote) = True Then
                Try
                    ' Double quotes are dropped, not escaped, so a ledger whose name contains a
                    ' quote is requested, shown and named on its sheet without it.
                    Ledger = Ledger.Replace(ControlChars.Quote, "")
                Catch ex6 As Exception

                End Try
            End If
            If Ledger.Contains("Â") = True Then
                Try
                    ' Each accented letter is sent as a decimal numeric character reference, for
                    ' example "Â" becomes "&#194;" because its code point is U+00C2, which is 194.
                    Ledger = Ledger.Replace("Â", "&#194;")
                Catch ex6 As Exception

                End Try
            End If
            If Ledger.Contains("Ĉ") = True Then
                Try
                    Ledger = Ledger.Replace("Ĉ", "&#264;")
                Catch ex6 As Exception

                End Try
            End If
            If Ledger.Contains("Ê") = True Then
                Try
                    Ledger = Ledger.Replace("Ê", "&#202;")
                Catch ex6 As Exception

                End Try
            End If
            If Ledger.Contains("Ĝ") = True Then
                Try
                    Ledger = Ledger.Replace("Ĝ", "&#284;")
                Catch ex6 As Exception

                End Try
            End If
            If Ledger.Contains("Ĥ") = True Then
                Try
                    Ledger = Ledger.Replace("Ĥ", "&#292;")
                Catch ex6 As Exception

                End Try
            End If
            If Ledger.Contains("Î") = True Then
                Try
                    Ledger = Ledger.Replace("Î", "&#206;")
                Catch ex6 As Exception

                End Try
            End If
            If Ledger.Contains("Ĵ") = True Then
                Try
                    Ledger = Ledger.Replace("Ĵ", "&#308;")
                Catch ex6 As Exception

                End Try
            End If
            If Ledger.Contains("Ô") = True Then
                Try
                    Ledger = Ledger.Replace("Ô", "&#212;")
                Catch ex6 As Exception

                End Try
            End If
            If Ledger.Contains("Ŝ") = True Then
                Try
                    Ledger = Ledger.Replace("Ŝ", "&#348;")
                Catch ex6 As Exception

                End Try
            End If
            If Ledger.Contains("Û") = True Then
                Try
                    Ledger = Ledger.Replace("Û", "&#219;")
                Catch ex6 As Exception

                End Try
            End If
            If Ledger.Contains("Ŵ") = True Then
                Try
                    Ledger = Ledger.Replace("Ŵ", "&#372;")
                Catch ex6 As Exception

                End Try
            End If
            If Ledger.Contains("Ŷ") = True Then
                Try
                    Ledger = Ledger.Replace("Ŷ", "&#374;")
                Catch ex6 As Exception

                End Try
            End If
            If Ledger.Contains("Ẑ") = True Then
                Try
                    Ledger = Ledger.Replace("Ẑ", "&#7824;")
                Catch ex6 As Exception

                End Try

            End If
            If Ledger.Contains("â") = True Then
                Try
                    Ledger = Ledger.Replace("â", "&#226;")
                Catch ex6 As Exception

                End Try
            End If
            If Ledger.Contains("ĉ") = True Then
                Try
                    Ledger = Ledger.Replace("ĉ", "&#265;")
                Catch ex6 As Exception

                End Try
            End If
            If Ledger.Contains("ê") = True Then
                Try
                    Ledger = Ledger.Replace("ê", "&#234;")
                Catch ex6 As Exception

                End Try
            End If
            If Ledger.Contains("ĝ") = True Then
                Try
                    Ledger = Ledger.Replace("ĝ", "&#285;")
                Catch ex6 As Exception

                End Try
            End If
            If Ledger.Contains("ĥ") = True Then
                Try
                    Ledger = Ledger.Replace("ĥ", "&#293;")
                Catch ex6 As Exception

                End Try
            End If
            If Ledger.Contains("î") = True Then
                Try
                    Ledger = Ledger.Replace("î", "&#238;")
                Catch ex6 As Exception

                End Try
            End If
            If Ledger.Contains("ĵ") = True Then
                Try
                    Ledger = Ledger.Replace("ĵ", "&#309;")
                Catch ex6 As Exception

                End Try
            End If
            If Ledger.Contains("ô") = True Then
                Try
                    Ledger = Ledger.Replace("ô", "&#244;")
                Catch ex6 As Exception

                End Try
            End If
            If Ledger.Contains("ŝ") = True Then
                Try
                    Ledger = Ledger.Replace("ŝ", "&#349;")
                Catch ex6 As Exception

                End Try
            End If
            If Ledger.Contains("û") = True Then
                Try
                    Ledger = Ledger.Replace("û", "&#251;")
                Catch ex6 As Exception

                End Try
            End If
            If Ledger.Contains("ŵ") = True Then
                Try
                    Ledger = Ledger.Replace("ŵ", "&#373;")
                Catch ex6 As Exception

                End Try
            End If
            If Ledger.Contains("ŷ") = True Then
                Try
                    Ledger = Ledger.Replace("ŷ", "&#375;")
                Catch ex6 As Exception

                End Try
            End If
            If Ledger.Contains("ẑ") = True Then
                Try
                    Ledger = Ledger.Replace("ẑ", "&#7825;")
                Catch ex6 As Exception

                End Try
            Else
                Ledger = Ledger

            End If

            Try

                ' The name goes into LEDGERNAME, and the two dates go into SVFROMDATE and SVTODATE
                ' as day/month/year with no leading zeros, so day 5 of month 4 is sent as "5/4/"
                ' followed by the year. The doubled quotes are Visual Basic escapes and reach the
                ' request as single quote marks around each value.
                RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Ledger Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><LEDGERNAME>" & Ledger & "</LEDGERNAME></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Ledger Vouchers"" ISMODIFY=""Yes""><ADD> SET:ExplodeVNum :""Yes""</ADD><ADD> SET: ExplodeFlag :""No""</ADD><ADD> SET: SVFROMDATE :""" & Dtp_StartDate_Ext.Value.Day & "/" & Dtp_StartDate_Ext.Value.Month & "/" & Dtp_StartDate_Ext.Value.Year & """</ADD><ADD> SET: SVTODATE :""" & Dtp_EndDate_Ext.Value.Day & "/" & Dtp_EndDate_Ext.Value.Month & "/" & Dtp_EndDate_Ext.Value.Year & """</ADD><ADD> SET: ExplodeNarrFlag :""No""</ADD><ADD> SET: DBBillExplodeFlag :""No""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"


                cvResponse = Nothing
                ' If this gives Nothing, the Contains test below throws on the null string, and
                ' the outer Catch reports that no response was received and ends the whole method.
                cvResponse = GlobalVariable1.Response_TallyRequest

                ' Only the first escaped letter found in this fixed order decides the repair.
                ' Every "?" and every replacement character in the whole reply is turned into that
                ' one letter. For example, a name holding both "Â" and "ê" matches "&#194;" first,
                ' so the marks that stood for "ê" also become "Â".
                If Ledger.Contains("&#194;") = True Then
                    Try
                        cvResponse = cvResponse.Replace("?", "Â")
                    Catch ex5 As Exception

                    End Try

                    Try
                        cvResponse = cvResponse.Replace("�", "Â")
                    Catch ex5 As Exception

                    End Try
                ElseIf Ledger.Contains("&#264;") = True Then
                    Try
                        cvResponse = cvResponse.Replace("?", "Ĉ")
                    Catch ex5 As Exception

                    End Try

                    Try
                        cvResponse = cvResponse.Replace("�", "Ĉ")
                    Catch ex5 As Exception

                    End Try
                ElseIf Ledger.Contains("&#202;") = True Then
                    Try
                        cvResponse = cvResponse.Replace("?", "Ê")
                    Catch ex5 As Exception

                    End Try

                    Try
                        cvResponse = cvResponse.Replace("�", "Ê")
                    Catch ex5 As Exception

                    End Try
                ElseIf Ledger.Contains("&#284;") = True Then
                    Try
                        cvResponse = cvResponse.Replace("?", "Ĝ")
                    Catch ex5 As Exception

                    End Try

                    Try
                        cvResponse = cvResponse.Replace("�", "Ĝ")
                    Catch ex5 As Exception

                    End Try
                ElseIf Ledger.Contains("&#292;") = True Then
                    Try
                        cvResponse = cvResponse.Replace("?", "Ĥ")
                    Catch ex5 As Exception

                    End Try

                    Try
                        cvResponse = cvResponse.Replace("�", "Ĥ")
                    Catch ex5 As Exception

                    End Try
                ElseIf Ledger.Contains("&#206;") = True Then
                    Try
                        cvResponse = cvResponse.Replace("?", "Î")
                    Catch ex5 As Exception

                    End Try

                    Try
                        cvResponse = cvResponse.Replace("�", "Î")
                    Catch ex5 As Exception

                    End Try
                ElseIf Ledger.Contains("&#308;") = True Then
                    Try
                        cvResponse = cvResponse.Replace("?", "Ĵ")
                    Catch ex5 As Exception

                    End Try

                    Try
                        cvResponse = cvResponse.Replace("�", "Ĵ")
                    Catch ex5 As Exception

                    End Try
                ElseIf Ledger.Contains("&#212;") = True Then
                    Try
                        cvResponse = cvResponse.Replace("?", "Ô")
                    Catch ex5 As Exception

                    End Try

                    Try
                        cvResponse = cvResponse.Replace("�", "Ô")
                    Catch ex5 As Exception

                    End Try
                ElseIf Ledger.Contains("&#348;") = True Then
                    Try
                        cvResponse = cvResponse.Replace("?", "Ŝ")
                    Catch ex5 As Exception

                    End Try

                    Try
                        cvResponse = cvResponse.Replace("�", "Ŝ")
                    Catch ex5 As Exception

                    End Try
                ElseIf Ledger.Contains("&#219;") = True Then
                    Try
                        cvResponse = cvResponse.Replace("?", "Û")
                    Catch ex5 As Exception

                    End Try

                    Try
                        cvResponse = cvResponse.Replace("�", "Û")
                    Catch ex5 As Exception

                    End Try
                ElseIf Ledger.Contains("&#372;") = True Then
                    Try
                        cvResponse = cvResponse.Replace("?", "Ŵ")
                    Catch ex5 As Exception

                    End Try

                    Try
                        cvResponse = cvResponse.Replace("�", "Ŵ")
                    Catch ex5 As Exception

                    End Try
                ElseIf Ledger.Contains("&#374;") = True Then
                    Try
                        cvResponse = cvResponse.Replace("?", "Ŷ")
                    Catch ex5 As Exception

                    End Try

                    Try
                        cvResponse = cvResponse.Replace("�", "Ŷ")
                    Catch ex5 As Exception

                    End Try
                ElseIf Ledger.Contains("&#7824;") = True Then
                    Try
                        cvResponse = cvResponse.Replace("?", "Ẑ")
                    Catch ex5 As Exception

                    End Try

                    Try
                        cvResponse = cvResponse.Replace("�", "Ẑ")
                    Catch ex5 As Exception

                    End Try
                ElseIf Ledger.Contains("&#226;") = True Then
                    Try
                        cvResponse = cvResponse.Replace("?", "â")
                    Catch ex5 As Exception

                    End Try

                    Try
                        cvResponse = cvResponse.Replace("�", "â")
                    Catch ex5 As Exception

                    End Try
                ElseIf Ledger.Contains("&#265;") = True Then
                    Try
                        cvResponse = cvResponse.Replace("?", "ĉ")
                    Catch ex5 As Exception

                    End Try

                    Try
                        cvResponse = cvResponse.Replace("�", "ĉ")
                    Catch ex5 As Exception

                    End Try
                ElseIf Ledger.Contains("&#234;") = True Then
                    Try
                        cvResponse = cvResponse.Replace("?", "ê")
                    Catch ex5 As Exception

                    End Try

                    Try
                        cvResponse = cvResponse.Replace("�", "ê")
                    Catch ex5 As Exception

                    End Try
                ElseIf Ledger.Contains("&#285;") = True Then
                    Try
                        cvResponse = cvResponse.Replace("?", "ĝ")
                    Catch ex5 As Exception

                    End Try

                    Try
                        cvResponse = cvResponse.Replace("�", "ĝ")
                    Catch ex5 As Exception

                    End Try
                ElseIf Ledger.Contains("&#293;") = True Then
                    Try
                        cvResponse = cvResponse.Replace("?", "ĥ")
                    Catch ex5 As Exception

                    End Try

                    Try
                        cvResponse = cvResponse.Replace("�", "ĥ")
                    Catch ex5 As Exception

                    End Try
                ElseIf Ledger.Contains("&#238;") = True Then
                    Try
                        cvResponse = cvResponse.Replace("?", "î")
                    Catch ex5 As Exception

                    End Try

                    Try
                        cvResponse = cvResponse.Replace("�", "î")
                    Catch ex5 As Exception

                    End Try
                ElseIf Ledger.Contains("&#309;") = True Then
                    Try
                        cvResponse = cvResponse.Replace("?", "ĵ")
                    Catch ex5 As Exception

                    End Try

                    Try
                        cvResponse = cvResponse.Replace("�", "ĵ")
                    Catch ex5 As Exception

                    End Try
                ElseIf Ledger.Contains("&#244;") = True Then
                    Try
                        cvResponse = cvResponse.Replace("?", "ô")
                    Catch ex5 As Exception

                    End Try

                    Try
                        cvResponse = cvResponse.Replace("�", "ô")
                    Catch ex5 As Exception

                    End Try
                ElseIf Ledger.Contains("&#349;") = True Then
                    Try
                        cvResponse = cvResponse.Replace("?", "ŝ")
                    Catch ex5 As Exception

                    End Try

                    Try
                        cvResponse = cvResponse.Replace("�", "ŝ")
                    Catch ex5 As Exception

                    End Try
                ElseIf Ledger.Contains("&#251;") = True Then
                    Try
                        cvResponse = cvResponse.Replace("?", "û")
                    Catch ex5 As Exception

                    End Try

                    Try
                        cvResponse = cvResponse.Replace("�", "û")
                    Catch ex5 As Exception

                    End Try
                ElseIf Ledger.Contains("&#373;") = True Then
                    Try
                        cvResponse = cvResponse.Replace("?", "ŵ")
                    Catch ex5 As Exception

                    End Try

                    Try
                        cvResponse = cvResponse.Replace("�", "ŵ")
                    Catch ex5 As Exception

                    End Try
                ElseIf Ledger.Contains("&#375;") = True Then
                    Try
                        cvResponse = cvResponse.Replace("?", "ŷ")
                    Catch ex5 As Exception

                    End Try

                    Try
                        cvResponse = cvResponse.Replace("�", "ŷ")
                    Catch ex5 As Exception

                    End Try
                ElseIf Ledger.Contains("&#7825;") = True Then
                    Try
                        cvResponse = cvResponse.Replace("?", "ẑ")
                    Catch ex5 As Exception

                    End Try

                    Try
                        cvResponse = cvResponse.Replace("�", "ẑ")
                    Catch ex5 As Exception

                    End Try
                Else
                    ' With no escaped letter in the name, every "?" in the whole reply is removed,
                    ' not only those inside the ledger name.
                    cvResponse = cvResponse.Replace("?", "")

                End If




                ' A reply that contains an empty ENVELOPE element sets Validation to "Yes". Any
                ' other reply sets it to "No" and calls HttpReplace here, and the call is made
                ' once more after this block.
                If cvResponse.Contains("<ENVELOPE></ENVELOPE>") = True Then
                    Validation = "Yes"
                Else
                    Validation = "No"
                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try
                End If
            Catch ex As Exception
                ' A failure anywhere in building the request or cleaning the reply ends the method
                ' for all remaining ledgers, not only this one, and turns screen updating back on
                ' before telling the user.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                System.Windows.Forms.MessageBox.Show("No response received from Tally", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            str = Nothing
            str = RTxt_XML.Text

            str = cvResponse
            ' The raw reply is placed on the clipboard here and cleared again further down, before
            ' the grid rows are copied to the sheet through the clipboard.
            If str <> "" Then Clipboard.SetText(str)

            ' Worksheets.Add with only the After argument inserts a sheet after the active one and
            ' makes the new sheet active; that is the sheet removed by ActiveSheet.Delete below.
            Dim tempSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Try
                Try
                    ' Line breaks become spaces so the tag sequences matched below sit on one
                    ' line; each CR and each LF becomes its own space, so a CR LF pair turns into
                    ' two spaces.
                    str = str.Replace(vbCr, " ")
                Catch ex As Exception

                End Try
                Try
                    str = str.Replace(vbLf, " ")
                Catch ex As Exception

                End Try

                If str.Contains("<DSPVCHDATE></DSPVCHDATE>") = True Then
                    ' Empty date elements are given "-" so every voucher keeps one entry in
                    ' DSPVCHDATEArray. The row loop indexes every list by the
                    ' date node position.
                    str = str.Replace("<DSPVCHDATE></DSPVCHDATE>", "<DSPVCHDATE>-</DSPVCHDATE>")
                End If

                If str.Contains("</DSPVCHCRAMT>") = True Then
                    ' Every credit element gets an empty VCHLEDNARREXPLOSION element directly
                    ' after it.
                    str = str.Replace("</DSPVCHCRAMT>", "</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>")
                End If

                ' This exact text, including its six spaces, is collapsed back so a credit element
                ' already followed by a VCHLEDNARREXPLOSION does not get a second one. Any other
                ' run of whitespace between the two tags leaves the inserted empty element in
                ' place.
                If str.Contains("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>") = True Then
                    str = str.Replace("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>", "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>")
                End If
            Catch ex As Exception

            End Try

            cvResponse = str

            Try
                cvResponse = cvResponse.Replace(ControlChars.Quote, "").Trim
            Catch ex As Exception

            End Try

            Try
                Clipboard.Clear()
            Catch ex As Exception

            End Try
            Try

                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' DisplayAlerts is set again right before the delete because Excel otherwise asks
                ' the user to confirm removing a sheet.
                Globals.ThisAddIn.Application.ActiveSheet.Delete

            Catch ex As Exception

            End Try

            EndProgressBar()
            ' Ledger is still in its escaped form here, so a name with "&" shows as "&amp;" in
            ' this message.
            processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")

            ' In Visual Basic a String compared with = Nothing is also true for "", so an empty
            ' reply takes this branch too and skips the entity cleanup.
            If cvResponse = Nothing Then
                EndProgressBar()

            Else

                Try
                    Dim dsTemp As String = cvResponse
                    ' The alternation removes the character references for CR LF, LF and CR, and
                    ' the quote entity. For example, "A&#13;&#10;B" becomes "AB", and
                    ' "&quot;X&quot;" becomes "X".
                    Dim objReg As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    Dim outstr As String = objReg.Replace(dsTemp, "")
                    cvResponse = outstr
                Catch ex As Exception

                End Try

            End If

            ''Condtn is because of '\u0005'
            Try
                ' Character 5 is a control character that XML 1.0 does not allow, so
                ' XmlDocument.Load would reject the text if it were left in.
                cvResponse = cvResponse.Replace(ChrW(5), " ")
            Catch ex As Exception

            End Try
            ' Rows from the previous ledger are removed so each sheet receives only the current
            ' ledger's rows, and the RowCount test below reflects this ledger alone.
            DGV_LedVch_Summary.Rows.Clear()
            Try
                Dim XMLDoc As New XmlDocument


                Try
                    ' If the string cannot be parsed, GetNewXMLFile is handed the reply and the
                    ' document is read from test_Db.XML under pfFolderPath instead. That file is
                    ' deleted near the end of the sheet formatting. If this second load also
                    ' fails, control falls through to the outer Catch, which ends the method.
                    XMLDoc.Load(New StringReader(cvResponse))
                Catch ex As Exception
                    GetNewXMLFile(cvResponse)
                    XMLDoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try

                Try
                    cvResponse = cvResponse.Replace("&amp:", "&")
                Catch
                End Try

                ' The absolute path "/ENVELOPE" selects only the root element, so the outer loop
                ' runs once and the child selections read elements that sit directly under
                ' ENVELOPE.
                Dim DSPVCHDATEList As XmlNodeList = XMLDoc.DocumentElement.SelectNodes("/ENVELOPE")
                Dim DSPVCHDATE As String = Nothing
                ' The six lists are created fresh for each ledger and are read together by index,
                ' so entry i of each list is meant to describe the same voucher.
                Dim DSPVCHDATEArray As ArrayList = New ArrayList()
                Dim DSPVCHLEDACCOUNT As String = Nothing
                Dim DSPVCHLEDACCOUNTArray As ArrayList = New ArrayList()
                Dim DSPVCHTYPE As String = Nothing
                Dim DSPVCHTYPEArray As ArrayList = New ArrayList()
                Dim DSPEXPLVCHNUMBER As String = Nothing
                Dim DSPEXPLVCHNUMBERArray As ArrayList = New ArrayList()
                Dim DSPVCHDRAMT As String = Nothing
                Dim DSPVCHDRAMTArray As ArrayList = New ArrayList()
                Dim DSPVCHCRAMT As String = Nothing
                Dim DSPVCHCRAMTArray As ArrayList = New ArrayList()


                For Each DSPVCHDATEnode As XmlNode In DSPVCHDATEList
                    ''DSPVCHDATE
                    Dim TempDSPVCHDATEList As XmlNodeList = DSPVCHDATEnode.SelectNodes("DSPVCHDATE")

                    For Each DSPVCHDATErNode As XmlNode In TempDSPVCHDATEList
                        Try
                            If DSPVCHDATErNode.InnerText <> "" Then
                                DSPVCHDATE = DSPVCHDATErNode.InnerText
                                ' The date is stored as the text CDate('...'). The wrapper is
                                ' stripped again in column A after the grid has been pasted onto
                                ' the sheet.
                                DSPVCHDATE = "CDate('" & DSPVCHDATE & "')"
                                DSPVCHDATEArray.Add(DSPVCHDATE)
                            Else
                                ' An empty date gets "-" but is not added to the list, unlike the
                                ' other fields. The "-" filled into empty elements above keeps the
                                ' lists aligned.
                                DSPVCHDATE = "-"

                            End If

                        Catch ex As Exception

                        End Try
                    Next

                    ''DSPVCHLEDACCOUNT
                    Dim TempDSPVCHLEDACCOUNTList As XmlNodeList = DSPVCHDATEnode.SelectNodes("DSPVCHLEDACCOUNT")
                    ' Account, debit and credit add one entry per node whatever its text, so an
                    ' empty element still keeps its place in the list.
                    For Each DSPVCHLEDACCOUNTrNode As XmlNode In TempDSPVCHLEDACCOUNTList
                        Try
                            DSPVCHLEDACCOUNT = DSPVCHLEDACCOUNTrNode.InnerText
                            DSPVCHLEDACCOUNTArray.Add(DSPVCHLEDACCOUNT)
                        Catch ex As Exception

                        End Try
                    Next


                    ''DSPVCHTYPE
                    Dim TempDSPVCHTYPEList As XmlNodeList = DSPVCHDATEnode.SelectNodes("DSPVCHTYPE")
                    For Each DSPVCHTYPErNode As XmlNode In TempDSPVCHTYPEList
                        Try
                            ' An empty type becomes "-" and is still added. Types are compared
                            ' with "Jrnl" below, so "-" never produces a row.
                            If DSPVCHTYPErNode.InnerText <> "" Then
                                DSPVCHTYPE = DSPVCHTYPErNode.InnerText
                            Else
                                DSPVCHTYPE = "-"
                            End If

                            DSPVCHTYPEArray.Add(DSPVCHTYPE)
                        Catch ex As Exception

                        End Try
                    Next
                    ''DSPEXPLVCHNUMBER
                    Dim TempDSPEXPLVCHNUMBERList As XmlNodeList = DSPVCHDATEnode.SelectNodes("DSPEXPLVCHNUMBER")
                    For Each DSPEXPLVCHNUMBERrNode As XmlNode In TempDSPEXPLVCHNUMBERList
                        Try
                            If DSPEXPLVCHNUMBERrNode.InnerText <> "" Then
                                DSPEXPLVCHNUMBER = DSPEXPLVCHNUMBERrNode.InnerText
                                ' The first six characters are cut, the rest is trimmed, and the
                                ' last character is dropped, so "xxxxxx 101)" becomes "101". Text
                                ' of six characters or fewer throws, and the Catch skips the
                                ' entry, leaving this list one shorter than the others.
                                DSPEXPLVCHNUMBER = DSPEXPLVCHNUMBER.Remove(0, 6)
                                DSPEXPLVCHNUMBER = DSPEXPLVCHNUMBER.Trim()
                                DSPEXPLVCHNUMBER = DSPEXPLVCHNUMBER.Remove(DSPEXPLVCHNUMBER.Length - 1)
                            Else
                                DSPEXPLVCHNUMBER = "-"
                            End If

                            DSPEXPLVCHNUMBERArray.Add(DSPEXPLVCHNUMBER)
                        Catch ex As Exception

                        End Try
                    Next

                    ''DSPVCHDRAMT
                    Dim TempDSPVCHDRAMTList As XmlNodeList = DSPVCHDATEnode.SelectNodes("DSPVCHDRAMT")
                    For Each DSPVCHDRAMTrNode As XmlNode In TempDSPVCHDRAMTList
                        Try
                            DSPVCHDRAMT = DSPVCHDRAMTrNode.InnerText
                            ' Every minus sign is removed from the debit text, so "-1,200.00"
                            ' becomes "1,200.00". Credit amounts below are kept exactly as
                            ' received.
                            DSPVCHDRAMT = DSPVCHDRAMT.Replace("-", "")
                            DSPVCHDRAMTArray.Add(DSPVCHDRAMT)
                        Catch ex As Exception

                        End Try
                    Next
                    ''DSPVCHCRAMT
                    Dim TempDSPVCHCRAMTList As XmlNodeList = DSPVCHDATEnode.SelectNodes("DSPVCHCRAMT")
                    For Each DSPVCHCRAMTrNode As XmlNode In TempDSPVCHCRAMTList
                        Try
                            DSPVCHCRAMT = DSPVCHCRAMTrNode.InnerText
                            DSPVCHCRAMTArray.Add(DSPVCHCRAMT)
                        Catch ex As Exception

                        End Try
                    Next


                    ' The date node count sets how many entries are read from every list. If a
                    ' list is shorter, DSPVCHTYPEArray(i) throws, and the outer Catch ends the
                    ' whole method rather than just this ledger.
                    For i = 0 To TempDSPVCHDATEList.Count - 1

                        ' Only journal vouchers become grid rows; the grid row count decides below
                        ' whether this ledger gets a worksheet at all.
                        If DSPVCHTYPEArray(i).ToString = "Jrnl" Then
                            DGV_LedVch_Summary.Rows.Add()

                            Try
                                ' Each cell is written through RowCount - 1, taken as the row just
                                ' added, and each cell has its own Try, so a missing list entry
                                ' leaves only that cell empty.
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(0).Value = DSPVCHDATEArray(i)
                            Catch ex As Exception

                            End Try
                            Try
                                ' Numeric references such as "&#194;" and "&amp;" are turned back
                                ' into their characters in the ledger text written to the grid.
                                Ledger = Regex.Replace(Ledger, "&#(\d+);", Function(m As Match) Char.ConvertFromUtf32(CInt(m.Groups(1).Value))).Replace("&amp;", "&")
                                ' Ledger was overwritten on the line above, so once at least one
                                ' journal row exists, the sheet name built further down starts
                                ' from the decoded text.
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(1).Value = Ledger
                            Catch ex As Exception

                            End Try
                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(2).Value = DSPVCHLEDACCOUNTArray(i)
                            Catch ex As Exception

                            End Try
                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(3).Value = DSPVCHTYPEArray(i)
                            Catch ex As Exception

                            End Try
                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(4).Value = DSPEXPLVCHNUMBERArray(i)
                            Catch ex As Exception

                            End Try
                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(5).Value = DSPVCHDRAMTArray(i)
                            Catch ex As Exception

                            End Try
                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(6).Value = DSPVCHCRAMTArray(i)
                            Catch ex As Exception

                            End Try
                        End If
                    Next
                Next


            Catch ex As Exception
                EndProgressBar()
                Exit Sub
            End Try

            ' A ledger with no journal rows is skipped, and the loop moves on to the next
            ' ledger.
            If DGV_LedVch_Summary.RowCount = 0 Then
                EndProgressBar()
                Continue While
            Else
                Validation = "No"

                Globals.ThisAddIn.Application.ActiveWorkbook.Activate()
                ' A second sheet is added after the active one and becomes active. All writing and
                ' formatting below goes through ActiveSheet, so no other sheet may be activated
                ' before the paste. wshelper holds the reference that is later passed to
                ' releaseObject1.
                Dim wshelper As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                Dim FndRslt As String = GFName

                Try

                    ' An exception from ListOfSheetNames or from both rename attempts is swallowed
                    ' by the outer Catch, and the sheet then keeps the default name Excel gave it.
                    SheetFileName = ListOfSheetNames(FndRslt)

                    Try

                        LedgerName1 = Ledger.Replace("&amp;", "&")
                        LedgerName1 = REMOVEALPHANUMERIC(LedgerName1)
                        LedgerName1 = LedgerName1.Replace(" ", "_")
                        Try
                            ' The first attempt cuts the name to 31 characters, the sheet name
                            ' limit in Excel. Substring(0, 31) throws on shorter names, and the
                            ' Catch then keeps the whole name.
                            LedgerName1 = LedgerName1.Substring(0, 31)
                        Catch ex As Exception
                            LedgerName1 = LedgerName1
                        End Try

                        Globals.ThisAddIn.Application.ActiveSheet.Name = LedgerName1

                    Catch ex As Exception
                        ' Reached when the first rename fails, for example because another sheet
                        ' already uses that name. The name is cut to 20 characters and given "_"
                        ' plus the current millisecond, so "ABC_Ltd" at millisecond 457 becomes
                        ' "ABC_Ltd_457", at most 24 characters.
                        LedgerName1 = Ledger.Replace("&amp;", "&")
                        LedgerName1 = REMOVEALPHANUMERIC(LedgerName1)
                        LedgerName1 = LedgerName1.Replace(" ", "_")

                        Try
                            LedgerName1 = LedgerName1.Substring(0, 20)
                        Catch ex1 As Exception
                            LedgerName1 = LedgerName1
                        End Try

                        LedgerName1 = LedgerName1 & "_" & Now.Millisecond
                        Globals.ThisAddIn.Application.ActiveSheet.Name = LedgerName1
                    End Try

                Catch ex As Exception

                End Try

                Try
                    Call Delimiters()
                Catch ex As Exception

                End Try



                Dim i As Integer = 0
                For i = 0 To DGV_LedVch_Summary.Columns.Count - 1

                    ' Row 1 receives the grid's column header text, one cell per grid column
                    ' starting at column A, in the same order as the cells filled above.
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = DGV_LedVch_Summary.Columns(i).HeaderText.ToString

                Next


                Dim oSheet As Object
                oSheet = Globals.ThisAddIn.Application.ActiveSheet
                Dim oRng As Object
                oRng = oSheet.Range("A1")
                oRng.EntireRow.Font.Bold = True

                Dim TitleStrinG As String

                ' Header text is left out of the copy because row 1 already holds it.
                ' GetClipboardContent gives tab-separated Unicode text with one line per row,
                ' which Excel splits into cells when pasting.
                DGV_LedVch_Summary.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_LedVch_Summary.SelectAll()
                TitleStrinG = TryCast(DGV_LedVch_Summary.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(TitleStrinG, TextDataFormat.UnicodeText)


                ' The target starts at A2 below the header, and the +1 on the row count accounts
                ' for row 1. With 7 columns and 12 rows, and ConvertToLetter giving "G" for 7, the
                ' range is "A2:G13".
                oSheet.Range("A2:" & GlobalVariable1.ConvertToLetter(DGV_LedVch_Summary.ColumnCount) & DGV_LedVch_Summary.RowCount + 1).Select()

                oSheet.Paste()


                Clipboard.Clear()
                oSheet = Nothing
                releaseObject1(wshelper)



                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                ' Selecting row 2 before setting FreezePanes freezes the rows above it, so the
                ' header stays visible while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                ''FIRST ROW HEADING ALIGNMENT

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                ' Any column that autofits wider than 80 is capped at 80 and set to wrap, so long
                ' text grows in height instead of width.
                For statuscol = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, statuscol + 1).entirecolumn.select()
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, statuscol + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, statuscol + 1).select()
                Next

                FreezeHeaderRow()

                ' Both branches strip the CDate(' and ') wrapper from column A with a
                ' partial-match Replace. Only the Else branch goes on to format, filter, sort and
                ' delete the fallback file, while the first branch exits the whole method.
                If DGV_LedVch_Summary.RowCount = 0 Or Validation = "Yes" Then
                    Try
                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select
                        Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                        Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Catch ex As Exception

                    End Try
                    Exit Sub
                Else
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select
                    Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                    Try
                        HormoniseColName()
                    Catch ex As Exception

                    End Try

                    Try
                        Globals.ThisAddIn.Application.Range("A1").Select()
                        ' AutoFilter with no arguments toggles the filter, which is why the end of
                        ' the loop checks AutoFilterMode and turns it back on if this call removed
                        ' it.
                        Globals.ThisAddIn.Application.Selection.AutoFilter()
                    Catch ex As Exception

                    End Try

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                        ' Columns follow the order in which grid cells 0 to 6 were filled. Column
                        ' A (date) is right-aligned, B and C (ledger and account) left, D to F
                        ' (type, number, debit) right, and G (credit) left.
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

                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    Catch ex As Exception

                    End Try

                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").EntireColumn.Select()
                        ' F and G hold the debit and credit amounts as pasted and get the built-in
                        ' Comma number style.
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    Catch ex As Exception

                    End Try

                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                        Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                        ' Row 1 is set back to left alignment, replacing the centering given to
                        ' the header earlier.
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    Catch ex As Exception

                    End Try

                    Try
                        ' Rows whose column D, the voucher type as pasted, is blank are deleted.
                        ' SpecialCells raises an error when no blank cell exists, and the Catch
                        ' absorbs it.
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("D").SpecialCells(Excel.XlCellType.xlCellTypeBlanks).EntireRow.Delete()
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    Catch ex As Exception

                    End Try

                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                        ' The sheet is looked up by LedgerName1, so sorting only works when one of
                        ' the renames above succeeded; otherwise the lookup fails and the Catch
                        ' skips the sort.
                        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Clear()
                        ' Sort keys apply in this order: date in A, then type in D, then voucher
                        ' number in E, all ascending. Header = xlYes keeps row 1 out of the sorted
                        ' data.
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
                        ' The fallback file written during parsing is removed only on this path,
                        ' so it stays on disk when the first branch above exits early.
                        If File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                            File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                        End If
                    Catch ex As Exception

                    End Try
                End If

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' The filter is applied again only when it is off, which restores it if the toggle
                ' above removed it and leaves an existing filter untouched.
                If Not Globals.ThisAddIn.Application.ActiveSheet.AutoFilterMode Then
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                End If

            End If

        End While
    End Sub
End Class
