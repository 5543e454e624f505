' For each ledger ticked in Chk_ListOfLedgers, builds an XML request for that ledger's vouchers
' over a financial-year range, gets Tally's reply through GlobalVariable1, restores accented
' letters in it, and adds one grid row per ledger entry of each voucher. The request is stored in
' GlobalVariable1.RequestXML just before the argument-less Response_TallyRequest call, and the
' current names are kept in the class fields Ledger and Tr_Led. After all ledgers are read, parent
' and primary group can be filled in over ODBC, amounts are cut to digits and dots, and the grid
' is pasted through the clipboard into a new formatted worksheet.
Imports System.Data.Odbc
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Windows.Forms.CheckedListBox
Imports System.Xml

Imports Microsoft.Office.Interop
Imports Microsoft.Office.Tools
Imports Microsoft.Win32
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_Audit_CashBankTrans
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes no arguments. It reads the ledger checklist, the two source radio buttons and the
    ''' Chk_Parent and Chk_PrimaryGroup boxes from the form, and its results are the filled
    ''' DGV_DisplayExt grid and a new active worksheet. The connection-error exit and the no-rows
    ''' exit both leave through Exit Sub, so they return before the final EndProgressBar call at the
    ''' bottom.
    ''' </summary>
    Private Sub ListOfLedgersDetails4Vouchers()
        ' Excel redraws and prompts are turned off for the whole run. Of the exits here, only the
        ' connection-error path sets ScreenUpdating back to True, and DisplayAlerts is not set
        ' back anywhere in this method.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            ' Runs before the loop reads CheckedItems, so whatever it does to the check states
            ' decides which ledgers are fetched. A failure is ignored, and the ticks as they stand
            ' are used.
            Call GlobalVariable1.SelectAll(Chk_ListOfLedgers)
        Catch ex As Exception

        End Try

        ' The grid is emptied and detached from any data source because rows are added one at a
        ' time with Rows.Add below. A data-bound DataGridView does not allow that.
        Me.DGV_DisplayExt.Rows.Clear()
        Me.DGV_DisplayExt.DataSource = Nothing

        Dim Response_Trans As String
        Try
            GlobalVariable1.StartProgressBar1()

            Response_Trans = Nothing
            GlobalVariable1.RequestXML = Nothing
            ' Collects the raw names of ledgers whose reply could not be parsed, taken from Tr_Led
            ' rather than the escaped Ledger. Each name is prefixed with a line break, and the
            ' list is shown in a single message after the loop.
            Dim Unread As String = ""

            For Each itemChecked As Object In Me.Chk_ListOfLedgers.CheckedItems
                ' Ledger and Tr_Led are class fields, not locals, so after the loop they hold the
                ' last checked ledger. Tr_Led keeps the name exactly as listed, while Ledger is
                ' escaped below for use in the request.
                Ledger = itemChecked.ToString()
                Tr_Led = Ledger
                ' Each check below runs in turn, so every listed character found is replaced.
                If Ledger.Contains("&") Then
                    Try
                        ' A bare "&" would make the request invalid XML. For example, "Cash &
                        ' Bank" becomes "Cash &amp; Bank".
                        Ledger = Ledger.Replace("&", "&amp;")
                    Catch ex As Exception
                    End Try
                End If
                ' Runs after the "&" step, so the ampersand inside "&lt;" and "&gt;" is not
                ' escaped a second time. For example, "A<B" becomes "A&lt;B".
                Ledger = Ledger.Replace("<", "&lt;").Replace(">", "&gt;")
                If Ledger.Contains("""") Then
                    Try
                        ' Double quotes are dropped, not escaped, because the name is placed
                        ' between literal quote characters in CHILDOF. For example, 'The "Best"
                        ' Co' is requested as 'The Best Co'.
                        Ledger = Ledger.Replace("""", "")
                    Catch ex As Exception
                    End Try
                End If
                ' Each accented letter is turned into a decimal character reference whose number
                ' is the letter's Unicode code point. For example, Â is U+00C2, which is 12*16+2 =
                ' 194. These steps follow the "&" step, so the "&" they add stays as written. The
                ' reply fix-up further down looks for these same references.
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
                ' Letters outside Latin-1 get larger numbers. For example, Ẑ is U+1E90, which is
                ' 4096+14*256+9*16 = 7824.
                If Ledger.Contains("Ẑ") Then
                    Try
                        Ledger = Ledger.Replace("Ẑ", "&#7824;")
                    Catch ex As Exception
                    End Try
                End If
                ' Lower-case letters get their own references. For example, ê is U+00EA, which is
                ' 14*16+10 = 234, so "Crêpe" becomes "Cr&#234;pe".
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

                ' ==============================================================================
                Try
                    ' This is the XML Tally Request for Vouchers Import
                    If Rb_TallyGateway.Checked = True Then
                        ' Export request for a collection of vouchers belonging to the ledger
                        ' named in CHILDOF, with the fields listed in FETCH. The period runs from
                        ' 1 April of gReMinVal to 31 March of gReMaxVal, and each date is wrapped
                        ' in literal quote characters. With 2022 and 2023, the range is
                        ' "01/04/2022" to "31/03/2023".
                        GlobalVariable1.RequestXML = "<ENVELOPE>" +
                                                     "<HEADER>" +
                                                     "<VERSION>1</VERSION>" +
                                                     "<TALLYREQUEST>Export</TALLYREQUEST>" +
                                                     "<TYPE>Collection</TYPE>" +
                                                     "<ID>Vouchers of Party</ID>" +
                                                     "</HEADER>" +
                                                     "<BODY>" +
                                                     "<DESC>" +
                                                     "<STATICVARIABLES>" +
                                                     "<EXPLODEFLAG>Yes</EXPLODEFLAG>" +
                                                     "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" +
                                                     "<SVFROMDATE TYPE=" + """Date""" + ">" + """" + "01/04/" + GlobalVariable1.gReMinVal + """" + "</SVFROMDATE>" +
                                                     "<SVTODATE TYPE=" + """Date""" + ">" + """" + "31/03/" + GlobalVariable1.gReMaxVal + """" + "</SVTODATE>" +
                                                     "</STATICVARIABLES>" +
                                                     "<TDL>" +
                                                     "<TDLMESSAGE>" +
                                                     "<COLLECTION NAME=" + """Vouchers of Party""" + " ISMODIFY=" + """No""" + ">" +
                                                     "<TYPE>VOUCHERS:LEDGER</TYPE>" +
                                                     "<CHILDOF>" + """" + Ledger + """" + "</CHILDOF>" +
                                                     "<FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION," +
                                                             "INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH>" +
                                                     "</COLLECTION>" +
                                                     "</TDLMESSAGE>" +
                                                     "</TDL>" +
                                                     "</DESC>" +
                                                     "</BODY>" +
                                                     "</ENVELOPE>"
                    ElseIf Rb_Custom.Checked = True Then
                        ' Builds text identical to the gateway branch, so any change to the
                        ' request must be made in both. When neither radio button is checked,
                        ' RequestXML is not assigned for this ledger and keeps the value it
                        ' already had. That is Nothing for the first ledger and the previous
                        ' ledger's request after that.
                        GlobalVariable1.RequestXML = "<ENVELOPE>" +
                                                     "<HEADER>" +
                                                     "<VERSION>1</VERSION>" +
                                                     "<TALLYREQUEST>Export</TALLYREQUEST>" +
                                                     "<TYPE>Collection</TYPE>" +
                                                     "<ID>Vouchers of Party</ID>" +
                                                     "</HEADER>" +
                                                     "<BODY>" +
                                                     "<DESC>" +
                                                     "<STATICVARIABLES>" +
                                                     "<EXPLODEFLAG>Yes</EXPLODEFLAG>" +
                                                     "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" +
                                                     "<SVFROMDATE TYPE=" + """Date""" + ">" + """" + "01/04/" + GlobalVariable1.gReMinVal + """" + "</SVFROMDATE>" +
                                                     "<SVTODATE TYPE=" + """Date""" + ">" + """" + "31/03/" + GlobalVariable1.gReMaxVal + """" + "</SVTODATE>" +
                                                     "</STATICVARIABLES>" +
                                                     "<TDL>" +
                                                     "<TDLMESSAGE>" +
                                                     "<COLLECTION NAME=" + """Vouchers of Party""" + " ISMODIFY=" + """No""" + ">" +
                                                     "<TYPE>VOUCHERS:LEDGER</TYPE>" +
                                                     "<CHILDOF>" + """" + Ledger + """" + "</CHILDOF>" +
                                                     "<FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION," +
                                                             "INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH>" +
                                                     "</COLLECTION>" +
                                                     "</TDLMESSAGE>" +
                                                     "</TDL>" +
                                                     "</DESC>" +
                                                     "</BODY>" +
                                                     "</ENVELOPE>"
                    End If
                    Response_Trans = Nothing
                    ' Response_TallyRequest takes no argument, and the request it is meant for is
                    ' the one just stored in GlobalVariable1.RequestXML. Any exception from this
                    ' call, or from building the request above, ends the whole method through the
                    ' Catch below.
                    Response_Trans = GlobalVariable1.Response_TallyRequest()

                    Try
                        ' Only the first reference found in the escaped name, checked in this
                        ' fixed order with upper case before lower case, selects a letter. That
                        ' letter then replaces every "?" in the whole reply, not only inside the
                        ' name. For example, for "Cr&#234;pe" a reply containing "Cr?pe" becomes
                        ' "Crêpe". A name holding two different accented letters has only one of
                        ' them restored.
                        If Ledger.Contains("&#194;") Then
                            Try
                                Response_Trans = Response_Trans.Replace("?", "Â")
                            Catch ex As Exception
                            End Try
                            Try
                                ' This second replacement covers the Unicode replacement character
                                ' U+FFFD, which stands where a character could not be decoded. It
                                ' is mapped to the same letter.
                                Response_Trans = Response_Trans.Replace("�", "Â")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#264;") Then
                            Try
                                Response_Trans = Response_Trans.Replace("?", "Ĉ")
                            Catch ex As Exception
                            End Try
                            Try
                                Response_Trans = Response_Trans.Replace("�", "Ĉ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#202;") Then
                            Try
                                Response_Trans = Response_Trans.Replace("?", "Ê")
                            Catch ex As Exception
                            End Try
                            Try
                                Response_Trans = Response_Trans.Replace("�", "Ê")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#284;") Then
                            Try
                                Response_Trans = Response_Trans.Replace("?", "Ĝ")
                            Catch ex As Exception
                            End Try
                            Try
                                Response_Trans = Response_Trans.Replace("�", "Ĝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#292;") Then
                            Try
                                Response_Trans = Response_Trans.Replace("?", "Ĥ")
                            Catch ex As Exception
                            End Try
                            Try
                                Response_Trans = Response_Trans.Replace("�", "Ĥ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#206;") Then
                            Try
                                Response_Trans = Response_Trans.Replace("?", "Î")
                            Catch ex As Exception
                            End Try
                            Try
                                Response_Trans = Response_Trans.Replace("�", "Î")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#308;") Then
                            Try
                                Response_Trans = Response_Trans.Replace("?", "Ĵ")
                            Catch ex As Exception
                            End Try
                            Try
                                Response_Trans = Response_Trans.Replace("�", "Ĵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#212;") Then
                            Try
                                Response_Trans = Response_Trans.Replace("?", "Ô")
                            Catch ex As Exception
                            End Try
                            Try
                                Response_Trans = Response_Trans.Replace("�", "Ô")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#348;") Then
                            Try
                                Response_Trans = Response_Trans.Replace("?", "Ŝ")
                            Catch ex As Exception
                            End Try
                            Try
                                Response_Trans = Response_Trans.Replace("�", "Ŝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#219;") Then
                            Try
                                Response_Trans = Response_Trans.Replace("?", "Û")
                            Catch ex As Exception
                            End Try
                            Try
                                Response_Trans = Response_Trans.Replace("�", "Û")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#372;") Then
                            Try
                                Response_Trans = Response_Trans.Replace("?", "Ŵ")
                            Catch ex As Exception
                            End Try
                            Try
                                Response_Trans = Response_Trans.Replace("�", "Ŵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#374;") Then
                            Try
                                Response_Trans = Response_Trans.Replace("?", "Ŷ")
                            Catch ex As Exception
                            End Try
                            Try
                                Response_Trans = Response_Trans.Replace("�", "Ŷ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#7824;") Then
                            Try
                                Response_Trans = Response_Trans.Replace("?", "Ẑ")
                            Catch ex As Exception
                            End Try
                            Try
                                Response_Trans = Response_Trans.Replace("�", "Ẑ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#226;") Then
                            Try
                                Response_Trans = Response_Trans.Replace("?", "â")
                            Catch ex As Exception
                            End Try
                            Try
                                Response_Trans = Response_Trans.Replace("�", "â")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#265;") Then
                            Try
                                Response_Trans = Response_Trans.Replace("?", "ĉ")
                            Catch ex As Exception
                            End Try
                            Try
                                Response_Trans = Response_Trans.Replace("�", "ĉ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#234;") Then
                            Try
                                Response_Trans = Response_Trans.Replace("?", "ê")
                            Catch ex As Exception
                            End Try
                            Try
                                Response_Trans = Response_Trans.Replace("�", "ê")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#285;") Then
                            Try
                                Response_Trans = Response_Trans.Replace("?", "ĝ")
                            Catch ex As Exception
                            End Try
                            Try
                                Response_Trans = Response_Trans.Replace("�", "ĝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#293;") Then
                            Try
                                Response_Trans = Response_Trans.Replace("?", "ĥ")
                            Catch ex As Exception
                            End Try
                            Try
                                Response_Trans = Response_Trans.Replace("�", "ĥ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#238;") Then
                            Try
                                Response_Trans = Response_Trans.Replace("?", "î")
                            Catch ex As Exception
                            End Try
                            Try
                                Response_Trans = Response_Trans.Replace("�", "î")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#309;") Then
                            Try
                                Response_Trans = Response_Trans.Replace("?", "ĵ")
                            Catch ex As Exception
                            End Try
                            Try
                                Response_Trans = Response_Trans.Replace("�", "ĵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#244;") Then
                            Try
                                Response_Trans = Response_Trans.Replace("?", "ô")
                            Catch ex As Exception
                            End Try
                            Try
                                Response_Trans = Response_Trans.Replace("�", "ô")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#349;") Then
                            Try
                                Response_Trans = Response_Trans.Replace("?", "ŝ")
                            Catch ex As Exception
                            End Try
                            Try
                                Response_Trans = Response_Trans.Replace("�", "ŝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#251;") Then
                            Try
                                Response_Trans = Response_Trans.Replace("?", "û")
                            Catch ex As Exception
                            End Try
                            Try
                                Response_Trans = Response_Trans.Replace("�", "û")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#373;") Then
                            Try
                                Response_Trans = Response_Trans.Replace("?", "ŵ")
                            Catch ex As Exception
                            End Try
                            Try
                                Response_Trans = Response_Trans.Replace("�", "ŵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#375;") Then
                            Try
                                Response_Trans = Response_Trans.Replace("?", "ŷ")
                            Catch ex As Exception
                            End Try
                            Try
                                Response_Trans = Response_Trans.Replace("�", "ŷ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#7825;") Then
                            Try
                                Response_Trans = Response_Trans.Replace("?", "ẑ")
                            Catch ex As Exception
                            End Try
                            Try
                                Response_Trans = Response_Trans.Replace("�", "ẑ")
                            Catch ex As Exception
                            End Try
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        GlobalVariable1.HttpReplace()
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    ' Reached only when building the request or Response_TallyRequest throws,
                    ' because the steps after it catch their own errors. The method then ends at
                    ' once. Later ledgers are not requested, and rows already in the grid are not
                    ' written to any sheet.
                    GlobalVariable1.EndProgressBar()
                    MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try

                ' ==============================================================================
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception
                End Try
                ' The progress bar is closed for each ledger before its response is parsed. The
                ' message shows the escaped form of the name, so "&" appears as "&amp;".
                GlobalVariable1.EndProgressBar()
                PRISAREX_PF.processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")
                ' A VB string compared with Nothing is also equal to "". An empty response
                ' therefore skips this ledger as well, and the remaining ledgers are still read.
                If Response_Trans = Nothing Then
                    GlobalVariable1.EndProgressBar()
                    Continue For
                End If

                ' Steps: Remove all the unwanted characters, strings, symbols from string
                Try
                    Dim inputGst As String = Response_Trans
                    ' Encoded line breaks and &quot; are removed before parsing. A narration
                    ' "A&#13;&#10;B" becomes "AB" with no space, and quotes inside values
                    ' disappear.
                    Dim objRegex As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    Dim selectedGst As String = objRegex.Replace(inputGst, "")
                    Response_Trans = selectedGst
                Catch ex As Exception
                End Try
                Try
                    ' ChrW(5) is a control character that XML 1.0 does not allow in a document. It
                    ' is therefore replaced by a space before the reply is loaded.
                    Response_Trans = Response_Trans.Replace(ChrW(5).ToString(), " ")
                Catch ex As Exception
                End Try

                Try
                    Dim GroupTB As XmlDocument = New XmlDocument()
                    Try
                        ' If the string does not parse, GetNewXMLFile is given the response and
                        ' the document is read from test_Db.XML instead. If that load also fails,
                        ' the outer Catch skips every voucher of this ledger, and one message after
                        ' the loop names it.
                        GroupTB.Load(New StringReader(Response_Trans))
                    Catch ex As Exception
                        GetNewXMLFile(Response_Trans)
                        GroupTB.Load(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                    End Try
                    ' The path is absolute, so it is matched from the document root whatever node
                    ' SelectNodes is called on. A reply with another structure yields an empty
                    ' list, which adds no rows and raises no error for this ledger.
                    Dim Vch_Nodes As XmlNodeList = GroupTB.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")
                    For Each Vch_Node As XmlNode In Vch_Nodes
                        Dim VchDate As String = ""
                        Dim VchType As String = ""
                        Dim VchNo_1 As String = ""
                        Dim VchDate_New As String = Nothing
                        ' Defaults for a voucher whose fields are missing. The value "NO" means a
                        ' voucher without ISOPTIONAL is treated as regular.
                        Dim isOptional As String = "NO"

                        Try
                            ' SelectSingleNode returns Nothing for a missing child, and .InnerText
                            ' on it throws. The Catch below then leaves this field and every later
                            ' field of the block at its default. For example, a voucher with no
                            ' VOUCHERTYPENAME gets an empty type and an empty number, even if
                            ' VOUCHERNUMBER exists.
                            VchDate = Vch_Node.SelectSingleNode("DATE").InnerText
                            VchType = Vch_Node.SelectSingleNode("VOUCHERTYPENAME").InnerText
                            Try
                                ' Continue For here moves on to the next voucher, since the
                                ' voucher loop is the innermost For around it. No row is added for
                                ' such a voucher.
                                If VchType = ("Attendance") Then
                                    ' Do not want to take "Attendance" voucher.
                                    Continue For
                                End If
                            Catch ex As Exception
                            End Try
                            VchNo_1 = Vch_Node.SelectSingleNode("VOUCHERNUMBER").InnerText
                            isOptional = Vch_Node.SelectSingleNode("ISOPTIONAL").InnerText
                            ' The comparison ignores case, so "Yes", "YES" and "yes" all mark the
                            ' voucher. The marker goes into the number column; for example, "12"
                            ' becomes "(Optional) 12".
                            If LCase(isOptional) = LCase("Yes") Then
                                VchNo_1 = "(Optional) " & VchNo_1
                            End If
                        Catch ex As Exception

                        End Try
                        Try

                            If VchDate IsNot Nothing AndAlso VchDate <> "" Then
                                ' DATE is read as yyyyMMdd, so for "20230415" the pieces are "15",
                                ' "04" and "2023". The CDate result is overwritten on the next
                                ' line. Its only effect is that a string CDate rejects jumps to
                                ' the Catch, which builds the same text.
                                VchDate_New = CStr(CDate(VchDate.Substring(6, 2) & "/" & VchDate.Substring(4, 2) & "/" & VchDate.Substring(0, 4)))
                                VchDate_New = VchDate.Substring(6, 2) & " " & getMonthName(VchDate.Substring(4, 2)) & " " & VchDate.Substring(0, 4)
                            End If
                        Catch ex As Exception
                            ' Repeats the formatting without CDate. If the date text is shorter
                            ' than eight characters, Substring throws here, outside any inner
                            ' handler. The outer Catch for this ledger then skips all its
                            ' remaining vouchers and lists the ledger as unread.
                            VchDate_New = VchDate.Substring(6, 2) & " " & getMonthName(VchDate.Substring(4, 2)) & " " & VchDate.Substring(0, 4)
                        End Try

                        Try
                            Me.DGV_DisplayExt.Refresh()
                            ' Rows.Add on an unbound grid needs columns, and cells up to index 7
                            ' are written later. The column count is therefore set to 8 before
                            ' each new row.
                            Me.DGV_DisplayExt.ColumnCount = 8
                        Catch ex As Exception
                        End Try
                        ' This row belongs to the voucher's first ledger entry. Each later entry
                        ' gets a new row that repeats the date, type and number.
                        Me.DGV_DisplayExt.Rows.Add()
                        Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(0).Value = VchDate_New
                        Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(2).Value = VchType
                        Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(3).Value = VchNo_1
                        ' LEDGERS
                        Dim ledgers_List As XmlNodeList
                        ' id counts entries across all three entry lists of the voucher, so only
                        ' the very first entry, from whichever list has one, fills the row added
                        ' above. For example, a voucher with one entry in ALLLEDGERENTRIES.LIST
                        ' and two inventory allocations yields three rows. A voucher with no
                        ' entries keeps a row holding only its date, type and number.
                        Dim id As Integer = 0
                        ' Unlike the two lists after it, this loop has no Try of its own. An error
                        ' here therefore ends the whole ledger through its outer Catch.
                        ledgers_List = Vch_Node.SelectNodes("LEDGERENTRIES.LIST")
                        For Each ledger_Node As XmlNode In ledgers_List
                            ' One First Iteration, Ledger and amount will get Printed for first time.
                            If id = 0 Then
                                Dim Ledger_Name As String = ""
                                Dim Ledger_Amt As String = ""
                                Try
                                    Ledger_Name = ledger_Node.SelectSingleNode("LEDGERNAME").InnerText
                                    Ledger_Amt = ledger_Node.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try
                                ' Ledger_Name is empty when LEDGERNAME is missing. If LEDGERNAME
                                ' exists but AMOUNT does not, the name is kept and the amount
                                ' stays empty, because the Catch only stops the second read.
                                Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(1).Value = Ledger_Name
                                ' =============================================================================
                                If Ledger_Amt.Contains("-") Then
                                    ' An amount with a minus sign goes to column index 4, and any
                                    ' other amount to index 5. When the text contains "=", only
                                    ' the part after the first "=" is kept. For example, "X = -₹
                                    ' 8000.00" gives " 8000.00", and the leftover space is removed
                                    ' by the clean-up after the loop.
                                    If Ledger_Amt.Contains("=") Then
                                        Dim Dedit_Creadit() As String = Ledger_Amt.Split("=")
                                        Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(4).Value = Dedit_Creadit(1).Replace("-₹ ", "")
                                    Else
                                        ' Without "=", every minus sign is removed, so "-1500.00"
                                        ' becomes "1500.00".
                                        Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(4).Value = Ledger_Amt.Replace("-", "")
                                    End If
                                Else
                                    If Ledger_Amt.Contains("=") Then
                                        Dim Dedit_Creadit() As String = Ledger_Amt.Split("=")
                                        ' For text without a minus sign, the marker removed is " ₹
                                        ' " with a space on both sides. For "X = ₹ 8000.00", the
                                        ' part after "=" is " ₹ 8000.00", which becomes "8000.00".
                                        Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(5).Value = Dedit_Creadit(1).Replace(" ₹ ", "")
                                    Else
                                        ' An amount with neither a sign nor "=" is copied as it
                                        ' is. That includes an empty string when AMOUNT was
                                        ' missing.
                                        Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(5).Value = Ledger_Amt
                                    End If
                                End If

                            Else
                                ' Same sequence as for the first entry, but on a freshly added row
                                ' that repeats the voucher's date, type and number.
                                Try
                                    Me.DGV_DisplayExt.Refresh()
                                    Me.DGV_DisplayExt.ColumnCount = 8
                                Catch ex As Exception
                                End Try
                                Me.DGV_DisplayExt.Rows.Add()
                                Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(0).Value = VchDate_New
                                Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(2).Value = VchType
                                Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(3).Value = VchNo_1

                                Dim Ledger_Name As String = ""
                                Dim Ledger_Amt As String = ""
                                Try
                                    Ledger_Name = ledger_Node.SelectSingleNode("LEDGERNAME").InnerText
                                    Ledger_Amt = ledger_Node.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try
                                Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(1).Value = Ledger_Name
                                ' =============================================================================
                                If Ledger_Amt.Contains("-") Then
                                    If Ledger_Amt.Contains("=") Then
                                        Dim Dedit_Creadit() As String = Ledger_Amt.Split("=")
                                        Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(4).Value = Dedit_Creadit(1).Replace("-₹ ", "")
                                    Else
                                        Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(4).Value = Ledger_Amt.Replace("-", "")
                                    End If
                                Else
                                    If Ledger_Amt.Contains("=") Then
                                        Dim Dedit_Creadit() As String = Ledger_Amt.Split("=")
                                        Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(5).Value = Dedit_Creadit(1).Replace(" ₹ ", "")
                                    Else
                                        Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(5).Value = Ledger_Amt
                                    End If
                                End If

                            End If
                            id = id + 1
                        Next

                        ' Second Iteration, Remaining Ledgers of Voucher will get Printed here
                        Try
                            Dim ledgers_List_1 As XmlNodeList
                            ' This list has its own Try, so an error in it still lets the
                            ' inventory allocations below be read for the same voucher.
                            ledgers_List_1 = Vch_Node.SelectNodes("ALLLEDGERENTRIES.LIST")
                            For Each ledger_Node_1 As XmlNode In ledgers_List_1

                                ' One First Iteration, Ledger and amount will get Printed for first time.
                                If id = 0 Then
                                    ' id is still 0 here only when LEDGERENTRIES.LIST was empty.
                                    ' In that case this list's first entry fills the voucher's own
                                    ' row.
                                    Dim Ledger_Name As String = ""
                                    Dim Ledger_Amt As String = ""
                                    Try
                                        Ledger_Name = ledger_Node_1.SelectSingleNode("LEDGERNAME").InnerText
                                        Ledger_Amt = ledger_Node_1.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(1).Value = Ledger_Name
                                    ' =============================================================================
                                    If Ledger_Amt.Contains("-") Then
                                        If Ledger_Amt.Contains("=") Then
                                            Dim Dedit_Creadit() As String = Ledger_Amt.Split("=")
                                            Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(4).Value = Dedit_Creadit(1).Replace("-₹ ", "")
                                        Else
                                            Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(4).Value = Ledger_Amt.Replace("-", "")
                                        End If
                                    Else
                                        If Ledger_Amt.Contains("=") Then
                                            Dim Dedit_Creadit() As String = Ledger_Amt.Split("=")
                                            Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(5).Value = Dedit_Creadit(1).Replace(" ₹ ", "")
                                        Else
                                            Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(5).Value = Ledger_Amt
                                        End If
                                    End If

                                Else
                                    Try
                                        Me.DGV_DisplayExt.Refresh()
                                        Me.DGV_DisplayExt.ColumnCount = 8
                                    Catch ex As Exception
                                    End Try
                                    Me.DGV_DisplayExt.Rows.Add()
                                    Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(0).Value = VchDate_New
                                    Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(2).Value = VchType
                                    Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(3).Value = VchNo_1

                                    Dim Ledger_Name As String = ""
                                    Dim Ledger_Amt As String = ""
                                    Try
                                        Ledger_Name = ledger_Node_1.SelectSingleNode("LEDGERNAME").InnerText
                                        Ledger_Amt = ledger_Node_1.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(1).Value = Ledger_Name
                                    ' =============================================================================
                                    If Ledger_Amt.Contains("-") Then
                                        If Ledger_Amt.Contains("=") Then
                                            Dim Dedit_Creadit() As String = Ledger_Amt.Split("=")
                                            Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(4).Value = Dedit_Creadit(1).Replace("-₹ ", "")
                                        Else
                                            Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(4).Value = Ledger_Amt.Replace("-", "")
                                        End If
                                    Else
                                        If Ledger_Amt.Contains("=") Then
                                            Dim Dedit_Creadit() As String = Ledger_Amt.Split("=")
                                            Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(5).Value = Dedit_Creadit(1).Replace(" ₹ ", "")
                                        Else
                                            Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(5).Value = Ledger_Amt
                                        End If
                                    End If

                                End If
                                id = id + 1
                            Next
                        Catch ex As Exception
                        End Try

                        ' Third Iteration, Inventory Ledgers of Voucher will get Printed here
                        Try
                            Dim ledgers_List_2 As XmlNodeList
                            ' Takes the ledger allocations nested under each inventory entry, so
                            ' each allocation becomes its own row.
                            ledgers_List_2 = Vch_Node.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                            For Each ledger_Node_2 As XmlNode In ledgers_List_2

                                ' One First Iteration, Ledger and amount will get Printed for first time.
                                If id = 0 Then
                                    ' Reached with id 0 only when neither of the earlier lists had
                                    ' an entry.
                                    Dim Ledger_Name As String = ""
                                    Dim Ledger_Amt As String = ""
                                    Try
                                        Ledger_Name = ledger_Node_2.SelectSingleNode("LEDGERNAME").InnerText
                                        Ledger_Amt = ledger_Node_2.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(1).Value = Ledger_Name
                                    ' =============================================================================
                                    If Ledger_Amt.Contains("-") Then
                                        If Ledger_Amt.Contains("=") Then
                                            Dim Dedit_Creadit() As String = Ledger_Amt.Split("=")
                                            Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(4).Value = Dedit_Creadit(1).Replace("-₹ ", "")
                                        Else
                                            Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(4).Value = Ledger_Amt.Replace("-", "")
                                        End If
                                    Else
                                        If Ledger_Amt.Contains("=") Then
                                            Dim Dedit_Creadit() As String = Ledger_Amt.Split("=")
                                            Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(5).Value = Dedit_Creadit(1).Replace(" ₹ ", "")
                                        Else
                                            Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(5).Value = Ledger_Amt
                                        End If
                                    End If

                                Else
                                    Try
                                        Me.DGV_DisplayExt.Refresh()
                                        Me.DGV_DisplayExt.ColumnCount = 8
                                    Catch ex As Exception
                                    End Try
                                    Me.DGV_DisplayExt.Rows.Add()
                                    Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(0).Value = VchDate_New
                                    Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(2).Value = VchType
                                    Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(3).Value = VchNo_1

                                    Dim Ledger_Name As String = ""
                                    Dim Ledger_Amt As String = ""
                                    Try
                                        Ledger_Name = ledger_Node_2.SelectSingleNode("LEDGERNAME").InnerText
                                        Ledger_Amt = ledger_Node_2.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(1).Value = Ledger_Name
                                    ' =============================================================================
                                    If Ledger_Amt.Contains("-") Then
                                        If Ledger_Amt.Contains("=") Then
                                            Dim Dedit_Creadit() As String = Ledger_Amt.Split("=")
                                            Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(4).Value = Dedit_Creadit(1).Replace("-₹ ", "")
                                        Else
                                            Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(4).Value = Ledger_Amt.Replace("-", "")
                                        End If
                                    Else
                                        If Ledger_Amt.Contains("=") Then
                                            Dim Dedit_Creadit() As String = Ledger_Amt.Split("=")
                                            Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(5).Value = Dedit_Creadit(1).Replace(" ₹ ", "")
                                        Else
                                            Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(5).Value = Ledger_Amt
                                        End If
                                    End If

                                End If
                                id = id + 1
                            Next
                        Catch ex As Exception
                        End Try
                    Next

                Catch ex As Exception
                    ' Any uncaught error while loading or walking the reply lands here, and the
                    ' vouchers of this ledger not yet added are skipped. Rows already added for
                    ' this ledger stay in the grid.
                    Unread = Unread & vbCrLf & Tr_Led
                End Try
                ' End of Transactions

            Next
            ' Unread starts with a line break, so each name appears on its own line after the
            ' caption.
            If Unread <> "" Then
                MessageBox.Show("Error in reading the Transactions of:" & Unread, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            ' =============================================================================================================================
            ' # Import Parent only at last after looping all Voucher
            If Chk_Parent.Checked = True Or Chk_PrimaryGroup.Checked = True Then
                Try
                    Dim Objconnection As New OdbcConnection
                    Dim Dt_GetData As New DataTable
                    Dim Req_Parent As String

                    Try
                        ' The DSN is picked by the bitness of the running process, since a 32-bit
                        ' process can only load a 32-bit ODBC driver and a 64-bit process a 64-bit
                        ' one. Both DSNs point to port 9000 on the local machine. If Open fails,
                        ' the Catch at the end of this block skips the whole lookup, and columns 6
                        ' and 7 stay empty.
                        If IntPtr.Size = 4 Then     ' 32-bit
                            Objconnection = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                        ElseIf IntPtr.Size = 8 Then ' 64-bit
                            Objconnection = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                        End If
                    Catch ex As Exception
                    End Try
                    Req_Parent = ""
                    ' Returns, for every ledger, its name, parent and primary group in that column
                    ' order. The matching loop below reads them as Ledg(0), Ledg(1) and Ledg(2).
                    Req_Parent = "Select $Name,$Parent,$_PrimaryGroup from ListofAllLedgers"
                    Objconnection.Open()
                    Try
                        Dim Ledg_Parent As OdbcDataAdapter = New OdbcDataAdapter(Req_Parent, Objconnection)
                        Ledg_Parent.Fill(Dt_GetData)
                    Finally
                        ' The connection is closed even when Fill throws. The exception then still
                        ' reaches the Catch at the end of the lookup.
                        Objconnection.Close()
                    End Try

                    For Each Ledg As DataRow In Dt_GetData.Rows
                        For GV_R = 0 To DGV_DisplayExt.RowCount - 1
                            ' Names are compared case-insensitively against grid column 1. The
                            ' grid holds names read through InnerText, where XML references are
                            ' already decoded, so they compare as plain text with the ODBC names.
                            ' Every grid row with a matching ledger is filled, and the work grows
                            ' with the number of ledgers times the number of rows.
                            If LCase(Ledg(0)) = LCase(Me.DGV_DisplayExt.Rows(GV_R).Cells(1).Value) Then
                                DGV_DisplayExt.Rows(GV_R).Cells(6).Value = Ledg(1)
                                DGV_DisplayExt.Rows(GV_R).Cells(7).Value = Ledg(2)
                            End If
                        Next
                    Next
                Catch ex As Exception

                End Try

            End If
            ' =============================================================================================================================
            ' Delete if Credit Creadit -ve sign
            Try
                ' Runs whether or not the lookup ran. Both amount columns are reduced to digits
                ' and dots so Excel can read the pasted text as numbers; for example, "1,500.00
                ' Dr" becomes "1500.00".
                For GV_R = 0 To DGV_DisplayExt.Rows.Count - 1
                    If Not Me.DGV_DisplayExt.Rows(GV_R).Cells(4).Value Is Nothing Then
                        Me.DGV_DisplayExt.Rows(GV_R).Cells(4).Value = Me.DGV_DisplayExt.Rows(GV_R).Cells(4).Value.ToString.Replace("-", "")
                        Dim cellText As String = DGV_DisplayExt.Rows(GV_R).Cells(4).Value
                        If Not cellText = Nothing Then
                            ' For Each walks the string as it was when the loop started. Each
                            ' Replace removes every copy of an unwanted character at once, so
                            ' later copies are already gone from cellText.
                            For Each ch As Char In cellText
                                Select Case ch
                                    Case "0"
                                    Case "1"
                                    Case "2"
                                    Case "3"
                                    Case "4"
                                    Case "5"
                                    Case "6"
                                    Case "7"
                                    Case "8"
                                    Case "9"
                                    Case "."
                                    Case Else
                                        cellText = cellText.Replace(ch, String.Empty)
                                End Select
                            Next

                        End If
                        Me.DGV_DisplayExt.Rows(GV_R).Cells(4).Value = cellText
                    End If
                    ' Column 5 gets the same character filter without the separate minus step,
                    ' because the filter itself removes any minus sign.
                    If Not Me.DGV_DisplayExt.Rows(GV_R).Cells(5).Value Is Nothing Then
                        Dim cellText As String = DGV_DisplayExt.Rows(GV_R).Cells(5).Value
                        If Not cellText = Nothing Then
                            For Each ch As Char In cellText
                                Select Case ch
                                    Case "0"
                                    Case "1"
                                    Case "2"
                                    Case "3"
                                    Case "4"
                                    Case "5"
                                    Case "6"
                                    Case "7"
                                    Case "8"
                                    Case "9"
                                    Case "."
                                    Case Else
                                        cellText = cellText.Replace(ch, String.Empty)
                                End Select
                            Next

                        End If
                        Me.DGV_DisplayExt.Rows(GV_R).Cells(5).Value = cellText
                    End If
                Next
            Catch ex As Exception
            End Try
            ' =============================================================================================================================
            DGV_DisplayExt.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            ' Right-aligns the two amount columns in the grid itself. Alignment on the sheet is
            ' set separately after pasting.
            DGV_DisplayExt.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            ' With no rows, the sheet gets only a bold "No Records Found" in A1. The method then
            ' ends without the header, formatting and temporary-file steps below.
            If DGV_DisplayExt.RowCount = 0 Then
                GlobalVariable1.EndProgressBar()
                ' Worksheets.Add with the active sheet as the After argument inserts the new sheet
                ' right after it and makes it active. Every ActiveSheet call that follows relies
                ' on that.
                Dim NewSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(Type.Missing,
                                                   Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim gfname As String = GlobalVariable1.GFName
                Try
                    ' The new sheet is named "Vch_" plus the name ListOfSheetNames returns for
                    ' GlobalVariable1.GFName. If that call or the rename fails, the sheet keeps
                    ' Excel's default name; Excel rejects duplicate names and names over 31
                    ' characters.
                    SheetFileName = GlobalVariable1.ListOfSheetNames(gfname)
                    Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.Font.Bold = True
                Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit
                Exit Sub
            End If
            ' =============================================================================
            ' =============================================================================
            Tr_Bal = "No"
            ' Same sheet creation and naming as in the empty case. Tr_Bal, a class field, is set
            ' to "No" just before it.
            Dim NewSheet_1 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(Type.Missing,
                                                   Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim gfname_1 As String = GlobalVariable1.GFName
            Try
                SheetFileName = GlobalVariable1.ListOfSheetNames(gfname_1)
                Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
            Catch ex As Exception
            End Try
            Try
                GlobalVariable1.Delimiters()
            Catch ex As Exception

            End Try

            ' Row 1 gets the grid's header texts, one per grid column, so grid index n lands in
            ' sheet column n+1. Index 0 goes to A, 4 and 5 to E and F, 6 to G and 7 to H.
            For Col_Len = 0 To Me.DGV_DisplayExt.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, Col_Len + 1) = Me.DGV_DisplayExt.Columns(Col_Len).HeaderText().ToString()
            Next
            Dim ActSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            With ActSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True

                ' Select all the cells
                DGV_DisplayExt.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                ' Copying without header text lets the data start in row 2, under the headers
                ' written above. The grid always has rows at this point, so SelectAll gives
                ' GetClipboardContent something to return. The user's clipboard contents are
                ' replaced by this text.
                Me.DGV_DisplayExt.SelectAll()
                ' get the Clipboard data in DataFormats.UnicodeText
                Dim contents As String = TryCast(DGV_DisplayExt.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                ' set the contents to the Clipboard
                System.Windows.Forms.Clipboard.SetText(contents, TextDataFormat.UnicodeText)
                ' Now Paste the contents to Excel
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                ' The grid's Unicode clipboard text separates cells with tabs and rows with line
                ' breaks. Paste at A2 therefore spreads it over the columns.
                Globals.ThisAddIn.Application.ActiveSheet.Paste
            End With

            releaseObject1(ActSheet)


            ' ########################## Format ##################################
            ' Tab Color Change
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            ' Header must be centered and Bold
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            ' With row 2 selected, FreezePanes keeps row 1, the header row, visible while
            ' scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

            ' ========================================================================================================================
            ' Column with text > 80, make the width to 80, just to give it a form of Excel Report
            For K As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                ' Each used column is selected in turn. A column wider than 80 after AutoFit is
                ' capped at 80 and wrapped, so a column AutoFit made 120 wide ends at 80 with its
                ' text on several lines.
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, K + 1).entirecolumn.select
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, K + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, K + 1).select
            Next

            Try
                ' Alignment by sheet column: A (the date) and D, E, F are right-aligned, and G and
                ' H are left-aligned. Application.Cells refers to the active sheet, so Cells(1, 4)
                ' is column D.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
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
                Globals.ThisAddIn.Application.Cells(1, 1).Select()
            Catch ex As Exception

            End Try
            ' =============================================================================
            Try
                ' E and F hold the amounts from grid columns 4 and 5. The Comma style formats them
                ' as numbers with thousands separators.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try
            Try
                If Chk_PrimaryGroup.Checked = False Then
                    ' H is deleted before G, because deleting G first would shift H into G and the
                    ' second delete would remove the wrong column. Column H holds the primary
                    ' group and column G the parent.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("H:H").Delete
                End If
            Catch ex As Exception

            End Try
            Try
                If Chk_Parent.Checked = False Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("G:G").Delete
                End If
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            GlobalVariable1.EndProgressBar()


            Try
                ' Removes the file the fallback load reads. The early exits above leave it in
                ' place.
                If File.Exists(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then
                    File.Delete(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try
            GlobalVariable1.FreezeHeaderRow()

            Try
                EmpCol()
                GlobalVariable1.HormoniseColName()
            Catch ex As Exception
            End Try

            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' Selection.AutoFilter switches the filter on for the table starting at A1. On a new
            ' sheet there is no filter yet to switch off.
            Globals.ThisAddIn.Application.Selection.AutoFilter()

        Catch ex As Exception
            ' Catches anything not handled inside, such as errors during sheet creation or
            ' clipboard copying, and shows its message.
            GlobalVariable1.EndProgressBar()
            MessageBox.Show("Error: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
        ' Also runs after a handled error, so the bar is closed on both the normal path and the
        ' error path. The earlier Exit Sub exits skip it.
        GlobalVariable1.EndProgressBar()
    End Sub
End Class
