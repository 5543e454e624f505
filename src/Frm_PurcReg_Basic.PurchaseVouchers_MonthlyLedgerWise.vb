' Builds one month's purchase register for the ledgers ticked in Chk_SelectLedger1 and writes it
' to a new Excel worksheet. For each ticked ledger it escapes the name and puts an XML export
' request into RequestXML. It sends the request through Response_TallyRequest, repairs the reply
' text, parses it, and appends one grid row per ledger line of every voucher whose type name
' contains "purchase". After all ledgers, it can add parent and primary group values from an ODBC
' query, and it reduces every amount to digits and dots. The grid is then pasted into the sheet
' through the clipboard, formatted, sorted, trimmed in summary mode and stripped of unticked
' optional columns. DGV_DisplayExt is the only buffer between the fetch stage and the Excel stage,
' so its column order fixes the sheet's column letters.
Imports System
Imports System.Data
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports System.IO
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Xml
Imports WINCER_PF
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Interop.Excel
Partial Public Class Frm_PurcReg_Basic
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Grid column index plus one gives the sheet column: 0 date→A, 1 ledger→B, 2 voucher type→C, 3
    ''' voucher number→D, 4 and 5 amounts→E and F, 6 party→G, 7 narration→H, 8 parent→I, 9 primary
    ''' group→J. Several later steps depend on this mapping: the right alignment of A and D to F,
    ''' the Comma style on E:F, the A1:H or A1:J sort range, and the summary-mode deletion keyed on
    ''' column E.
    ''' </summary>
    Private Sub PurchaseVouchers_MonthlyLedgerWise()

        StartProgressBar()
        ' processThread.Show displays a status text. It is called again for each ledger with that
        ' ledger's escaped name.
        processThread.Show("Extracting the Results...Please wait...")

        ' Screen updating and alert dialogs stay off for the whole run. The outer Catch turns both
        ' back on, and the column-removal step near the end sets ScreenUpdating to False again.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        ' The grid is unbound before its rows are cleared because DataGridView.Rows.Clear throws
        ' on a data-bound grid. Rows are added by hand below, so the grid must stay unbound for
        ' the whole run.
        DGV_DisplayExt.DataSource = Nothing
        DGV_DisplayExt.Rows.Clear()

        ' Everything up to the last formatting lines runs under this one Try. Its Catch only
        ' restores Excel's screen and alert settings, so an error without an inner Catch that
        ' shows a message ends the run silently.
        Try
            'Loading Progress Bar
            StartProgressBar1()
            'Loading Progress Bar End
            Dim XMLResponse As String = Nothing
            ' RequestXML is a field, not a local. The request reaches Response_TallyRequest
            ' through this field rather than as an argument, so it must be assigned before each
            ' call.
            RequestXML = Nothing
            ' One request and one parse happen per ticked ledger. Rows from all ledgers build up
            ' in the same grid with no de-duplication, so a voucher posted to two ticked ledgers
            ' is listed once for each of them.
            For Each CLK As Object In Chk_SelectLedger1.CheckedItems

                ' The name goes inside the CHILDOF element of the request, so it is rewritten
                ' below. Each check runs in turn, so every listed character found is rewritten.
                ' Quotes are dropped rather than escaped, because the CHILDOF value is itself
                ' wrapped in double quotes; the name sent then differs from the one in the list.
                Ledger = CLK.ToString
                'Replace & with &amp;
                If Ledger.Contains("&") Then
                    ' The ampersand must be escaped first. Every later replacement inserts text
                    ' that starts with "&" ("&lt;", "&#194;" and so on), and escaping "&"
                    ' afterwards would turn those into "&amp;lt;" and "&amp;#194;". Example:
                    ' "A&B<C" becomes "A&amp;B<C" and then "A&amp;B&lt;C".
                    Try
                        Ledger = Ledger.Replace("&", "&amp;")
                    Catch ex As Exception
                    End Try
                End If
                ' This replacement has no If guard, unlike its neighbours. String.Replace returns
                ' the text unchanged when "<" is absent, so the guards elsewhere only save a scan.
                Ledger = Ledger.Replace("<", "&lt;")
                If Ledger.Contains("'") Then
                    Try
                        Ledger = Ledger.Replace("'", "")
                    Catch ex2 As Exception
                    End Try
                End If
                If Ledger.Contains("""") Then
                    Try
                        Ledger = Ledger.Replace("""", "")
                    Catch ex3 As Exception
                    End Try
                End If
                If Ledger.Contains("Â") Then
                    Try
                        ' Accented letters travel as XML numeric character references. For
                        ' example, "Ô" becomes "&#212;", which stands for "Ô" in XML, so the
                        ' request text carries none of these letters itself.
                        Ledger = Ledger.Replace("Â", "&#194;")
                    Catch ex4 As Exception
                    End Try
                End If
                ' The following blocks all follow one pattern: each circumflex letter, upper case
                ' then lower case, becomes a decimal reference to its own code point. Adding a
                ' letter needs both a block here and a matching ElseIf in the reply handling
                ' below, which searches the escaped name for the same reference text.
                If Ledger.Contains("Ĉ") Then
                    Try
                        Ledger = Ledger.Replace("Ĉ", "&#264;")
                    Catch ex5 As Exception

                    End Try
                End If
                If Ledger.Contains("Ê") Then
                    Try
                        Ledger = Ledger.Replace("Ê", "&#202;")
                    Catch ex6 As Exception

                    End Try
                End If
                If Ledger.Contains("Ĝ") Then
                    Try
                        Ledger = Ledger.Replace("Ĝ", "&#284;")
                    Catch ex7 As Exception

                    End Try
                End If
                If Ledger.Contains("Ĥ") Then
                    Try
                        Ledger = Ledger.Replace("Ĥ", "&#292;")
                    Catch ex7 As Exception

                    End Try
                End If
                If Ledger.Contains("Î") Then
                    Try
                        Ledger = Ledger.Replace("Î", "&#206;")
                    Catch ex7 As Exception

                    End Try
                End If
                If Ledger.Contains("Ĵ") Then
                    Try
                        Ledger = Ledger.Replace("Ĵ", "&#308;")
                    Catch ex7 As Exception

                    End Try
                End If
                If Ledger.Contains("Ô") Then
                    Try
                        Ledger = Ledger.Replace("Ô", "&#212;")
                    Catch ex7 As Exception

                    End Try
                End If
                If Ledger.Contains("Ŝ") Then
                    Try
                        Ledger = Ledger.Replace("Ŝ", "&#348;")
                    Catch ex7 As Exception

                    End Try
                End If
                If Ledger.Contains("Û") Then
                    Try
                        Ledger = Ledger.Replace("Û", "&#219;")
                    Catch ex7 As Exception

                    End Try
                End If
                If Ledger.Contains("Ŵ") Then
                    Try
                        Ledger = Ledger.Replace("Ŵ", "&#372;")
                    Catch ex7 As Exception

                    End Try
                End If
                If Ledger.Contains("Ŷ") Then
                    Try
                        Ledger = Ledger.Replace("Ŷ", "&#374;")
                    Catch ex7 As Exception

                    End Try
                End If
                If Ledger.Contains("Ẑ") Then
                    Try
                        Ledger = Ledger.Replace("Ẑ", "&#7824;")
                    Catch ex7 As Exception

                    End Try
                End If
                If Ledger.Contains("â") Then
                    Try
                        Ledger = Ledger.Replace("â", "&#226;")
                    Catch ex7 As Exception

                    End Try
                End If
                If Ledger.Contains("ĉ") Then
                    Try
                        Ledger = Ledger.Replace("ĉ", "&#265;")
                    Catch ex7 As Exception

                    End Try
                End If
                If Ledger.Contains("ê") Then
                    Try
                        Ledger = Ledger.Replace("ê", "&#234;")
                    Catch ex7 As Exception

                    End Try
                End If
                If Ledger.Contains("ĝ") Then
                    Try
                        Ledger = Ledger.Replace("ĝ", "&#285;")
                    Catch ex7 As Exception

                    End Try
                End If
                If Ledger.Contains("ĥ") Then
                    Try
                        Ledger = Ledger.Replace("ĥ", "&#293;")
                    Catch ex7 As Exception

                    End Try
                End If
                If Ledger.Contains("î") Then
                    Try
                        Ledger = Ledger.Replace("î", "&#238;")
                    Catch ex7 As Exception

                    End Try
                End If
                If Ledger.Contains("ĵ") Then
                    Try
                        Ledger = Ledger.Replace("ĵ", "&#309;")
                    Catch ex7 As Exception

                    End Try
                End If
                If Ledger.Contains("ô") Then
                    Try
                        Ledger = Ledger.Replace("ô", "&#244;")
                    Catch ex7 As Exception

                    End Try
                End If
                If Ledger.Contains("ŝ") Then
                    Try
                        Ledger = Ledger.Replace("ŝ", "&#349;")
                    Catch ex7 As Exception

                    End Try
                End If
                If Ledger.Contains("û") Then
                    Try
                        Ledger = Ledger.Replace("û", "&#251;")
                    Catch ex7 As Exception

                    End Try
                End If
                If Ledger.Contains("ŵ") Then
                    Try
                        Ledger = Ledger.Replace("ŵ", "&#373;")
                    Catch ex7 As Exception

                    End Try
                End If
                If Ledger.Contains("ŷ") Then
                    Try
                        Ledger = Ledger.Replace("ŷ", "&#375;")
                    Catch ex7 As Exception

                    End Try
                End If
                If Ledger.Contains("ẑ") Then
                    Try
                        Ledger = Ledger.Replace("ẑ", "&#7825;")
                    Catch ex7 As Exception

                    End Try
                Else
                    Ledger = Ledger
                End If
                Try

                    ' The request asks for a custom collection of the vouchers that belong to the
                    ' one ledger named in CHILDOF. It covers the period from Month_StartDate to
                    ' Month_EndDate, and both dates are wrapped in literal double quotes. The
                    ' parser below reads DATE, VOUCHERTYPENAME, VOUCHERNUMBER, ISOPTIONAL,
                    ' PARTYNAME, NARRATION and three lists of ledger lines, so any field added to
                    ' the grid should be checked against the FETCH list.
                    RequestXML = "<ENVELOPE>" & _
                                "<HEADER>" & _
                      "<VERSION>1</VERSION>" & _
                     "<TALLYREQUEST>Export</TALLYREQUEST>" & _
                    "<TYPE>Collection</TYPE>" & _
                    "<ID>Vouchers of Party</ID>" & _
                 "</HEADER>" & _
                "<BODY>" & _
                 "<DESC>" & _
    "<STATICVARIABLES>" & _
    "<EXPLODEFLAG>Yes</EXPLODEFLAG>" & _
    "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & _
    "<SVFROMDATE TYPE=""Date"">""" & Month_StartDate & """</SVFROMDATE>" & _
    "<SVTODATE TYPE=""Date"">""" & Month_EndDate & """</SVTODATE>" & _
    "</STATICVARIABLES>" & _
    "<TDL>" & _
    "<TDLMESSAGE>" & _
     "<COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No"">" & _
     "<TYPE>VOUCHERS:LEDGER</TYPE>" & _
    "<CHILDOF>""" & Ledger & """</CHILDOF>" & _
    "<FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH>" & _
    "</COLLECTION>" & _
    "</TDLMESSAGE>" & _
    "</TDL>" & _
    "</DESC>" & _
    "</BODY>" & _
    "</ENVELOPE>"
                    XMLResponse = Nothing
                    ' Any exception from building or sending the request lands in the Catch below,
                    ' which ends the whole method. Rows already gathered for earlier ledgers are
                    ' then never written to a sheet, and only ScreenUpdating is switched back on.
                    XMLResponse = Response_TallyRequest()
                    Try
                        If Ledger.Contains("&#194;") Then
                            Try
                                XMLResponse = XMLResponse.Replace("?", "Â")
                            Catch ex1 As Exception
                            End Try
                            ' The replacement character is handled in its own Try, so a failure
                            ' while replacing "?" does not stop this second replacement.
                            Try
                                XMLResponse = XMLResponse.Replace("�", "Â")

                            Catch ex2 As Exception

                            End Try
                        ElseIf Ledger.Contains("&#264;") Then
                            Try
                                XMLResponse = XMLResponse.Replace("?", "Ĉ")
                            Catch ex1 As Exception
                            End Try
                            Try
                                XMLResponse = XMLResponse.Replace("�", "Ĉ")

                            Catch ex2 As Exception

                            End Try
                        ElseIf Ledger.Contains("&#202;") Then
                            Try
                                XMLResponse = XMLResponse.Replace("?", "Ê")
                            Catch ex1 As Exception
                            End Try
                            Try
                                XMLResponse = XMLResponse.Replace("�", "Ê")

                            Catch ex2 As Exception

                            End Try
                        ElseIf Ledger.Contains("&#284;") Then
                            Try
                                XMLResponse = XMLResponse.Replace("?", "Ĝ")
                            Catch ex1 As Exception
                            End Try
                            Try
                                XMLResponse = XMLResponse.Replace("�", "Ĝ")

                            Catch ex2 As Exception

                            End Try
                        ElseIf Ledger.Contains("&#292;") Then
                            Try
                                XMLResponse = XMLResponse.Replace("?", "Ĥ")
                            Catch ex1 As Exception
                            End Try
                            Try
                                XMLResponse = XMLResponse.Replace("�", "Ĥ")

                            Catch ex2 As Exception

                            End Try
                        ElseIf Ledger.Contains("&#206;") Then
                            Try
                                XMLResponse = XMLResponse.Replace("?", "Î")
                            Catch ex1 As Exception
                            End Try
                            Try
                                XMLResponse = XMLResponse.Replace("�", "Î")

                            Catch ex2 As Exception

                            End Try
                        ElseIf Ledger.Contains("&#308;") Then
                            Try
                                XMLResponse = XMLResponse.Replace("?", "Ĵ")
                            Catch ex1 As Exception
                            End Try
                            Try
                                XMLResponse = XMLResponse.Replace("�", "Ĵ")

                            Catch ex2 As Exception

                            End Try
                        ElseIf Ledger.Contains("&#212;") Then
                            Try
                                XMLResponse = XMLResponse.Replace("?", "Ô")
                            Catch ex1 As Exception
                            End Try
                            Try
                                XMLResponse = XMLResponse.Replace("�", "Ô")

                            Catch ex2 As Exception

                            End Try
                        ElseIf Ledger.Contains("&#348;") Then
                            Try
                                XMLResponse = XMLResponse.Replace("?", "Ŝ")
                            Catch ex1 As Exception
                            End Try
                            Try
                                XMLResponse = XMLResponse.Replace("�", "Ŝ")

                            Catch ex2 As Exception

                            End Try
                        ElseIf Ledger.Contains("&#219;") Then
                            Try
                                XMLResponse = XMLResponse.Replace("?", "Û")
                            Catch ex1 As Exception
                            End Try
                            Try
                                XMLResponse = XMLResponse.Replace("�", "Û")

                            Catch ex2 As Exception

                            End Try
                        ElseIf Ledger.Contains("&#372;") Then
                            Try
                                XMLResponse = XMLResponse.Replace("?", "Ŵ")
                            Catch ex1 As Exception
                            End Try
                            Try
                                XMLResponse = XMLResponse.Replace("�", "Ŵ")

                            Catch ex2 As Exception

                            End Try
                        ElseIf Ledger.Contains("&#374;") Then
                            Try
                                XMLResponse = XMLResponse.Replace("?", "Ŷ")
                            Catch ex1 As Exception
                            End Try
                            Try
                                XMLResponse = XMLResponse.Replace("�", "Ŷ")

                            Catch ex2 As Exception

                            End Try
                        ElseIf Ledger.Contains("&#7824;") Then
                            Try
                                XMLResponse = XMLResponse.Replace("?", "Ẑ")
                            Catch ex1 As Exception
                            End Try
                            Try
                                XMLResponse = XMLResponse.Replace("�", "Ẑ")

                            Catch ex2 As Exception

                            End Try
                        ElseIf Ledger.Contains("&#226;") Then
                            Try
                                XMLResponse = XMLResponse.Replace("?", "â")
                            Catch ex1 As Exception
                            End Try
                            Try
                                XMLResponse = XMLResponse.Replace("�", "â")

                            Catch ex2 As Exception

                            End Try
                        ElseIf Ledger.Contains("&#265;") Then
                            Try
                                XMLResponse = XMLResponse.Replace("?", "ĉ")
                            Catch ex1 As Exception
                            End Try
                            Try
                                XMLResponse = XMLResponse.Replace("�", "ĉ")

                            Catch ex2 As Exception

                            End Try
                        ElseIf Ledger.Contains("&#234;") Then
                            Try
                                XMLResponse = XMLResponse.Replace("?", "ê")
                            Catch ex1 As Exception
                            End Try
                            Try
                                XMLResponse = XMLResponse.Replace("�", "ê")

                            Catch ex2 As Exception

                            End Try
                        ElseIf Ledger.Contains("&#285;") Then
                            Try
                                XMLResponse = XMLResponse.Replace("?", "ĝ")
                            Catch ex1 As Exception
                            End Try
                            Try
                                XMLResponse = XMLResponse.Replace("�", "ĝ")

                            Catch ex2 As Exception

                            End Try
                        ElseIf Ledger.Contains("&#293;") Then
                            Try
                                XMLResponse = XMLResponse.Replace("?", "ĥ")
                            Catch ex1 As Exception
                            End Try
                            Try
                                XMLResponse = XMLResponse.Replace("�", "ĥ")

                            Catch ex2 As Exception

                            End Try
                        ElseIf Ledger.Contains("&#238;") Then
                            Try
                                XMLResponse = XMLResponse.Replace("?", "î")
                            Catch ex1 As Exception
                            End Try
                            Try
                                XMLResponse = XMLResponse.Replace("�", "î")

                            Catch ex2 As Exception

                            End Try
                        ElseIf Ledger.Contains("&#309;") Then
                            Try
                                XMLResponse = XMLResponse.Replace("?", "ĵ")
                            Catch ex1 As Exception
                            End Try
                            Try
                                XMLResponse = XMLResponse.Replace("�", "ĵ")

                            Catch ex2 As Exception

                            End Try
                        ElseIf Ledger.Contains("&#244;") Then
                            Try
                                XMLResponse = XMLResponse.Replace("?", "ô")
                            Catch ex1 As Exception
                            End Try
                            Try
                                XMLResponse = XMLResponse.Replace("�", "ô")

                            Catch ex2 As Exception

                            End Try
                        ElseIf Ledger.Contains("&#349;") Then
                            Try
                                XMLResponse = XMLResponse.Replace("?", "ŝ")
                            Catch ex1 As Exception
                            End Try
                            Try
                                XMLResponse = XMLResponse.Replace("�", "ŝ")

                            Catch ex2 As Exception

                            End Try
                        ElseIf Ledger.Contains("&#251;") Then
                            Try
                                XMLResponse = XMLResponse.Replace("?", "û")
                            Catch ex1 As Exception
                            End Try
                            Try
                                XMLResponse = XMLResponse.Replace("�", "û")

                            Catch ex2 As Exception

                            End Try
                        ElseIf Ledger.Contains("&#373;") Then
                            Try
                                XMLResponse = XMLResponse.Replace("?", "ŵ")
                            Catch ex1 As Exception
                            End Try
                            Try
                                XMLResponse = XMLResponse.Replace("�", "ŵ")

                            Catch ex2 As Exception

                            End Try
                        ElseIf Ledger.Contains("&#375;") Then
                            Try
                                XMLResponse = XMLResponse.Replace("?", "ŷ")
                            Catch ex1 As Exception
                            End Try
                            Try
                                XMLResponse = XMLResponse.Replace("�", "ŷ")

                            Catch ex2 As Exception

                            End Try
                        ElseIf Ledger.Contains("&#7825;") Then
                            Try
                                XMLResponse = XMLResponse.Replace("?", "ẑ")
                            Catch ex1 As Exception
                            End Try
                            Try
                                XMLResponse = XMLResponse.Replace("�", "ẑ")

                            Catch ex2 As Exception

                            End Try
                        Else
                            XMLResponse = XMLResponse.Replace("?", "")
                        End If
                    Catch ex3 As Exception

                    End Try
                    Try
                        GlobalVariable1.HttpReplace()
                    Catch ex4 As Exception

                    End Try

                Catch ex4 As Exception
                    EndProgressBar()
                    MessageBox.Show("Error in Tally Connection: " & ex4.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex5 As Exception

                End Try
                EndProgressBar()
                ' The message shows the name after escaping, so "&" appears as "&amp;".
                processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")
                ' In Visual Basic a String compared with Nothing is also equal to "". Both a
                ' missing and an empty reply therefore skip this ledger, and the rows already
                ' gathered for earlier ledgers are kept.
                If XMLResponse = Nothing Then
                    ' The progress display is closed and the loop moves on to the next ticked
                    ' ledger. No message is shown for an empty reply.
                    EndProgressBar()
                    Continue For
                End If

                ' If the regex step throws, XMLResponse keeps its unstripped text and parsing goes
                ' ahead with it.
                Try

                    'Code For Removing Line Feed
                    Dim XMLResp4 As String = XMLResponse
                    ' Line-break references and &quot; are stripped from the raw text before
                    ' parsing, so narrations load as one line and lose their double quotes.
                    Dim re4 As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    Dim res3 As String = re4.Replace(XMLResp4, "")

                    XMLResponse = res3
                Catch ex6 As Exception
                End Try

                Try
                    Dim XMLDocument As New XmlDocument
                    Try
                        ' If the reply does not parse as XML, it is loaded again from the fixed
                        ' test_Db.XML path under pfFolderPath, and that file is deleted near the
                        ' end of the run. If the second load fails too, the outer Catch skips
                        ' every voucher of this ledger and shows the error.
                        XMLDocument.Load(New StringReader(XMLResponse))
                    Catch ex As Exception
                        GetNewXMLFile(XMLResponse)
                        XMLDocument.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                    End Try
                    ' Only VOUCHER elements at exactly this path are read. A reply with any other
                    ' shape gives an empty node list, and the ledger then adds no rows and shows
                    ' no message.
                    Dim XMLNodes As XmlNodeList = XMLDocument.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")

                    ' Each voucher's header fields are first gathered into locals.
                    ' SelectSingleNode returns Nothing for a missing element, so a missing child
                    ' raises NullReferenceException at InnerText. The surrounding Try absorbs it,
                    ' and the locals not yet read keep their defaults.
                    For Each A_NODE As XmlNode In XMLNodes
                        Dim BBDate As String = ""
                        Dim BBVchType As String = ""
                        Dim BBVchNum As String = ""
                        Dim BBPartLed As String = ""
                        Dim BBNarr As String = Nothing
                        Dim BBVCHDt As String = Nothing
                        Dim BBOpt As String = "NO"
                        ' DATE, VOUCHERTYPENAME, VOUCHERNUMBER and ISOPTIONAL share one Try, so
                        ' the first missing element stops the reading of the rest. If DATE or
                        ' VOUCHERTYPENAME is missing, the type filter is never reached and the
                        ' voucher is kept with an empty type.
                        Try
                            BBDate = A_NODE.SelectSingleNode("DATE").InnerText
                            BBVchType = A_NODE.SelectSingleNode("VOUCHERTYPENAME").InnerText

                            Try
                                'Filtering Only Purchase Vouchers
                                If LCase(BBVchType).Contains("purchase") = True Then
                                Else
                                    Continue For
                                End If
                            Catch ex As Exception

                            End Try

                            BBVchNum = A_NODE.SelectSingleNode("VOUCHERNUMBER").InnerText
                            ' Optional vouchers are kept but marked. With ISOPTIONAL "Yes" in any
                            ' case, number "12" is shown as "(Optional) 12". BBOpt starts as "NO",
                            ' so a missing ISOPTIONAL leaves the number unmarked.
                            BBOpt = A_NODE.SelectSingleNode("ISOPTIONAL").InnerText
                            If LCase(BBOpt) = LCase("Yes") Then
                                BBVchNum = "(Optional) " & BBVchNum
                            End If
                        Catch ex As Exception

                        End Try

                        Try
                            ' PARTYNAME has its own Try, so a voucher with no party still keeps
                            ' its other fields and gets an empty party cell.
                            BBPartLed = A_NODE.SelectSingleNode("PARTYNAME").InnerText
                        Catch ex As Exception

                        End Try

                        Try
                            ' A missing NARRATION leaves BBNarr as Nothing, and the narration cell
                            ' then stays empty.
                            BBNarr = A_NODE.SelectSingleNode("NARRATION").InnerText
                            BBNarr = BBNarr.Replace("&#13;&#10;", "")
                        Catch ex As Exception

                        End Try
                        Try
                            ' The displayed date is built from the yyyymmdd text in DATE. For
                            ' "20240415", Substring(6, 2) is "15", Substring(4, 2) is "04" and
                            ' Substring(0, 4) is "2024". The cell gets "15", the text getMonthName
                            ' returns for "04", and "2024", joined by spaces. The CDate value is
                            ' replaced on the next line, so BBVCHDt always ends up as this text.
                            If (BBDate IsNot Nothing) = True Or Not BBDate = "" Then
                                BBVCHDt = CDate(BBDate.Substring(6, 2) & "/" & _
                                        BBDate.Substring(4, 2) & "/" & _
                                        BBDate.Substring(0, 4))
                                BBVCHDt = BBDate.Substring(6, 2) & " " & getMonthName(BBDate.Substring(4, 2)) & " " & _
                                                   BBDate.Substring(0, 4)
                            End If
                        Catch ex As Exception
                            ' The Catch builds the same text, so a CDate failure does not change
                            ' the result. If DATE is shorter than eight characters, Substring
                            ' throws again here. That exception leaves the voucher loop, and the
                            ' outer Catch shows a message and ends the parsing of this ledger.
                            BBVCHDt = BBDate.Substring(6, 2) & " " & getMonthName(BBDate.Substring(4, 2)) & " " & _
                                                   BBDate.Substring(0, 4)
                        End Try


                        ' The voucher's first row gets the header fields and the narration. Only
                        ' this first row carries the narration; the extra rows added for further
                        ' ledger lines repeat date, type, number and party but leave column 7
                        ' empty.
                        DGV_DisplayExt.Rows.Add()
                        ' Every write addresses RowCount - 1, on the basis that it is the row just
                        ' added. That holds when the grid shows no new-row placeholder at the end,
                        ' which AllowUserToAddRows would add.
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = BBVCHDt
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = BBVchType
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = BBVchNum
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(6).Value = BBPartLed
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(7).Value = BBNarr

                        'Ledger Entries
                        Dim XMLNodes3 As XmlNodeList = A_NODE.SelectNodes("LEDGERENTRIES.LIST")
                        ' i counts ledger lines across all three lists of this voucher:
                        ' LEDGERENTRIES.LIST, ALLLEDGERENTRIES.LIST and the allocations under
                        ' ALLINVENTORYENTRIES.LIST. Only the voucher's very first line, from
                        ' whichever list it comes, fills the row added above; every later line
                        ' adds a new row. A voucher with no lines in any list keeps one row with
                        ' empty ledger and amount cells.
                        Dim i As Integer = 0
                        For Each L_NODE As XmlNode In XMLNodes3
                            If i = 0 Then
                                Dim BBLedgerName As String = ""
                                Dim BBLedgerAmt As String = ""
                                Try
                                    ' LEDGERNAME and AMOUNT share a Try. If LEDGERNAME is missing,
                                    ' both stay empty. If only AMOUNT is missing, the name is kept
                                    ' and the amount is "", which has no "-" and so goes to column
                                    ' 5 as an empty string.
                                    BBLedgerName = L_NODE.SelectSingleNode("LEDGERNAME").InnerText
                                    BBLedgerAmt = L_NODE.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = BBLedgerName
                                ' The sign picks the column: an amount containing "-" goes to
                                ' column 4 (sheet E), and any other amount to column 5 (sheet F).
                                ' A plain amount loses every "-", so "-1500.00" is stored as
                                ' "1500.00" in column 4. With "=", only the text after the first
                                ' "=" is kept and "-₹ " is removed: "X = -₹ 250.00" gives "
                                ' 250.00", and the cleanup pass after the loop strips the space.
                                If BBLedgerAmt.Contains("-") Then
                                    If BBLedgerAmt.Contains("=") Then
                                        Dim SplitedAmt() As String = BBLedgerAmt.Split("="c)
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = SplitedAmt(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = BBLedgerAmt.Replace("-", "")
                                    End If
                                Else
                                    ' Positive amounts containing "=" lose " ₹ ", with its leading
                                    ' space. For "X = ₹ 250.00", the part after "=" is " ₹
                                    ' 250.00", which becomes "250.00".
                                    If BBLedgerAmt.Contains("=") Then
                                        Dim SplitedAmt() As String = BBLedgerAmt.Split("="c)
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = SplitedAmt(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = BBLedgerAmt
                                    End If
                                End If
                            Else
                                ' Each later line of the voucher starts a new row that repeats its
                                ' date, type, number and party. The amount handling is the same as
                                ' for the first line.
                                DGV_DisplayExt.Rows.Add()
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = BBVCHDt
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = BBVchType
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = BBVchNum
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(6).Value = BBPartLed
                                Dim BBLedgerName As String = ""
                                Dim BBLedgerAmt As String = ""
                                Try
                                    BBLedgerName = L_NODE.SelectSingleNode("LEDGERNAME").InnerText
                                    BBLedgerAmt = L_NODE.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = BBLedgerName
                                If BBLedgerAmt.Contains("-") Then
                                    If BBLedgerAmt.Contains("=") Then
                                        Dim SplitedAmt() As String = BBLedgerAmt.Split("="c)
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = SplitedAmt(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = BBLedgerAmt.Replace("-", "")
                                    End If
                                Else
                                    If BBLedgerAmt.Contains("=") Then
                                        Dim SplitedAmt() As String = BBLedgerAmt.Split("="c)
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = SplitedAmt(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = BBLedgerAmt
                                    End If
                                End If
                            End If
                            i = i + 1
                        Next

                        'All Ledger Entries
                        Try
                            ' ALLLEDGERENTRIES.LIST is read after LEDGERENTRIES.LIST and uses the
                            ' same counter. Its first line therefore fills the voucher's first row
                            ' only when the earlier list was empty. Its own Try means a failure
                            ' here drops the rest of this list, but the allocation lines below are
                            ' still read.
                            Dim XMLNodes3A As XmlNodeList = A_NODE.SelectNodes("ALLLEDGERENTRIES.LIST")

                            For Each L_NODE As XmlNode In XMLNodes3A
                                If i = 0 Then
                                    Dim BBLedgerName As String = ""
                                    Dim BBLedgerAmt As String = ""
                                    Try
                                        BBLedgerName = L_NODE.SelectSingleNode("LEDGERNAME").InnerText
                                        BBLedgerAmt = L_NODE.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = BBLedgerName
                                    If BBLedgerAmt.Contains("-") Then
                                        If BBLedgerAmt.Contains("=") Then
                                            Dim SplitedAmt() As String = BBLedgerAmt.Split("="c)
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = SplitedAmt(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = BBLedgerAmt.Replace("-", "")
                                        End If
                                    Else
                                        If BBLedgerAmt.Contains("=") Then
                                            Dim SplitedAmt() As String = BBLedgerAmt.Split("="c)
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = SplitedAmt(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = BBLedgerAmt
                                        End If
                                    End If
                                Else
                                    DGV_DisplayExt.Rows.Add()
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = BBVCHDt
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = BBVchType
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = BBVchNum
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(6).Value = BBPartLed
                                    Dim BBLedgerName As String = ""
                                    Dim BBLedgerAmt As String = ""
                                    Try
                                        BBLedgerName = L_NODE.SelectSingleNode("LEDGERNAME").InnerText
                                        BBLedgerAmt = L_NODE.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = BBLedgerName
                                    If BBLedgerAmt.Contains("-") Then
                                        If BBLedgerAmt.Contains("=") Then
                                            Dim SplitedAmt() As String = BBLedgerAmt.Split("="c)
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = SplitedAmt(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = BBLedgerAmt.Replace("-", "")
                                        End If
                                    Else
                                        If BBLedgerAmt.Contains("=") Then
                                            Dim SplitedAmt() As String = BBLedgerAmt.Split("="c)
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = SplitedAmt(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = BBLedgerAmt
                                        End If
                                    End If
                                End If
                                i = i + 1
                            Next

                        Catch ex As Exception

                        End Try

                        'Inventory Entries
                        'Accounting Allocations
                        Try
                            ' Allocations nested under each inventory entry are the third source
                            ' of lines. An allocation naming the same ledger as a line read above
                            ' still gets its own row, because the lists are never compared with
                            ' one another.
                            Dim XMLNodes4 As XmlNodeList = A_NODE.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")

                            For Each L_NODE As XmlNode In XMLNodes4

                                If i = 0 Then
                                    Dim BBLedgerName As String = ""
                                    Dim BBLedgerAmt As String = ""
                                    Try
                                        BBLedgerName = L_NODE.SelectSingleNode("LEDGERNAME").InnerText
                                        BBLedgerAmt = L_NODE.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = BBLedgerName
                                    If BBLedgerAmt.Contains("-") Then
                                        If BBLedgerAmt.Contains("=") Then
                                            Dim SplitedAmt() As String = BBLedgerAmt.Split("="c)
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = SplitedAmt(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = BBLedgerAmt.Replace("-", "")
                                        End If
                                    Else
                                        If BBLedgerAmt.Contains("=") Then
                                            Dim SplitedAmt() As String = BBLedgerAmt.Split("="c)
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = SplitedAmt(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = BBLedgerAmt
                                        End If
                                    End If
                                Else
                                    DGV_DisplayExt.Rows.Add()
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = BBVCHDt
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = BBVchType
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = BBVchNum
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(6).Value = BBPartLed
                                    Dim BBLedgerName As String = ""
                                    Dim BBLedgerAmt As String = ""
                                    Try
                                        BBLedgerName = L_NODE.SelectSingleNode("LEDGERNAME").InnerText
                                        BBLedgerAmt = L_NODE.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = BBLedgerName
                                    If BBLedgerAmt.Contains("-") Then
                                        If BBLedgerAmt.Contains("=") Then
                                            Dim SplitedAmt() As String = BBLedgerAmt.Split("="c)
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = SplitedAmt(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = BBLedgerAmt.Replace("-", "")
                                        End If
                                    Else
                                        If BBLedgerAmt.Contains("=") Then
                                            Dim SplitedAmt() As String = BBLedgerAmt.Split("="c)
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = SplitedAmt(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = BBLedgerAmt
                                        End If
                                    End If
                                End If
                                i = i + 1
                            Next
                        Catch ex As Exception

                        End Try
                    Next
                Catch ex As Exception
                    ' The message names the ledger as listed (CLK), not the escaped text. The
                    ' remaining vouchers of this ledger are skipped, and the outer loop goes on to
                    ' the next ledger.
                    MessageBox.Show(CLK.ToString & ": " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Try
            Next

            ' Parent and primary group come from a separate ODBC query of all ledgers. The DSN is
            ' chosen by process bitness: IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit
            ' one. Any failure here, such as the server not answering, leaves columns 8 and 9
            ' empty and shows the error.
            If Chk_MW_Trans_Parent.Checked = True Or Chk_MW_Trans_PriGrp.Checked = True Then
                Try
                    Dim cnn As New OdbcConnection
                    Dim dt As New System.Data.DataTable

                    Dim Str As String
                    Try
                        If IntPtr.Size = 4 Then
                            ' 32-bit 
                            cnn = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                        ElseIf IntPtr.Size = 8 Then
                            ' 64-bit 
                            cnn = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                        End If
                    Catch ex As Exception
                    End Try
                    Str = ""
                    ' Either checkbox triggers this same query, which returns name, parent and
                    ' primary group for every ledger. Columns 8 and 9 are both filled whichever
                    ' box is ticked; the unticked one is later removed from the sheet by its
                    ' header text.
                    Str = "Select $Name,$Parent,$_PrimaryGroup from ListofAllLedgers"

                    ' If IntPtr.Size were neither 4 nor 8, cnn would still be the connection
                    ' created above with no connection string. Open would then throw into the
                    ' Catch below.
                    cnn.Open()
                    Dim ADP As New OdbcDataAdapter(Str, cnn)
                    Try
                        ' Finally closes the connection whether or not Fill succeeds. An exception
                        ' from Fill still reaches the Catch and its message.
                        ADP.Fill(dt)
                    Finally
                        cnn.Close()
                    End Try
                    ' Every result row is compared with every grid row, so the work grows as
                    ' ledgers times rows. The match is on grid column 1, the line's ledger name,
                    ' ignoring case. If a name appears twice in the result, the later row
                    ' overwrites the earlier match.
                    For Each Dr As DataRow In dt.Rows
                        For iRow As Integer = 0 To DGV_DisplayExt.RowCount - 1
                            If LCase(Dr(0)) = LCase(DGV_DisplayExt.Rows(iRow).Cells(1).Value) Then
                                DGV_DisplayExt.Rows(iRow).Cells(8).Value = Dr(1)
                                DGV_DisplayExt.Rows(iRow).Cells(9).Value = Dr(2)
                            End If
                        Next
                    Next

                Catch ex As Exception
                    MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Try
            End If
            ' Amounts are reduced to digits and dots. Column 4 first loses its "-" signs, then
            ' every other character is removed. Example: "₹ 1,25,000.50" becomes "125000.50". An
            ' exception stops the cleanup for all rows after the one that failed.
            Try
                For iRow As Integer = 0 To DGV_DisplayExt.Rows.Count - 1
                    If DGV_DisplayExt.Rows(iRow).Cells(4).Value Is Nothing Then
                    Else
                        DGV_DisplayExt.Rows(iRow).Cells(4).Value = DGV_DisplayExt.Rows(iRow).Cells(4).Value.ToString.Replace("-", "")
                        Dim StringAmt As String = DGV_DisplayExt.Rows(iRow).Cells(4).Value
                        If StringAmt = Nothing Then
                        Else
                            ' The loop walks the original characters while StringAmt is
                            ' reassigned. Each disallowed character removes all of its copies at
                            ' once, so a later repeat of that character finds nothing left to
                            ' replace.
                            For Each A_Chr As Char In StringAmt
                                Select Case A_Chr
                                    Case "."
                                        'Nothing Need To Do
                                    Case "0", "1", "2", "3", "4", "5", "6", "7", "8", "9"
                                        'Keep These
                                    Case Else
                                        'Any other character is not allowed and hence it is converted to empty string.
                                        StringAmt = StringAmt.Replace(A_Chr, String.Empty)
                                End Select
                            Next
                        End If
                        DGV_DisplayExt.Rows(iRow).Cells(4).Value = StringAmt
                    End If

                    ' Column 5 is cleaned the same way but without the separate "-" pass. The
                    ' character loop would remove a "-" here anyway.
                    If DGV_DisplayExt.Rows(iRow).Cells(5).Value Is Nothing Then
                    Else
                        Dim StringAmt As String = DGV_DisplayExt.Rows(iRow).Cells(5).Value
                        If StringAmt = Nothing Then
                        Else
                            For Each A_Chr As Char In StringAmt
                                Select Case A_Chr
                                    Case "."
                                        'Nothing Need To Do
                                    Case "0", "1", "2", "3", "4", "5", "6", "7", "8", "9"
                                        'Do Nothing to Keep These
                                    Case Else
                                        'Any other character is not allowed and hence it is converted to empty string.
                                        StringAmt = StringAmt.Replace(A_Chr, String.Empty)
                                End Select
                            Next
                        End If
                        DGV_DisplayExt.Rows(iRow).Cells(5).Value = StringAmt
                    End If
                Next
            Catch ex As Exception
            End Try
            ' This right alignment applies in the grid only. Alignment in the sheet is set
            ' separately after the paste.
            DGV_DisplayExt.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_DisplayExt.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            ' GFName is chosen from MonthName and the Details/Summary option. For example,
            ' "AllVch_August" with Rb_MW_Details checked gives "PurcReg_Det_Aug". If MonthName
            ' matches none of these values, or neither option is checked, GFName is not assigned
            ' here and keeps its earlier value. June, July and March are written in full while the
            ' other months are shortened, so the exact strings matter.
            If MonthName = "AllVch_April" Then
                If Rb_MW_Details.Checked = True Then
                    GFName = "PurcReg_Det_April"
                ElseIf Rb_MW_Summary.Checked = True Then
                    GFName = "PurcReg_Sum_April"
                End If

            ElseIf MonthName = "AllVch_May" Then

                If Rb_MW_Details.Checked = True Then
                    GFName = "PurcReg_Det_May"
                ElseIf Rb_MW_Summary.Checked = True Then
                    GFName = "PurcReg_Sum_May"
                End If
            ElseIf MonthName = "AllVch_June" Then

                If Rb_MW_Details.Checked = True Then
                    GFName = "PurcReg_Det_June"
                ElseIf Rb_MW_Summary.Checked = True Then
                    GFName = "PurcReg_Sum_June"
                End If

            ElseIf MonthName = "AllVch_July" Then

                If Rb_MW_Details.Checked = True Then
                    GFName = "PurcReg_Det_July"
                ElseIf Rb_MW_Summary.Checked = True Then
                    GFName = "PurcReg_Sum_July"
                End If

            ElseIf MonthName = "AllVch_August" Then

                If Rb_MW_Details.Checked = True Then
                    GFName = "PurcReg_Det_Aug"
                ElseIf Rb_MW_Summary.Checked = True Then
                    GFName = "PurcReg_Sum_Aug"
                End If

            ElseIf MonthName = "AllVch_September" Then
                If Rb_MW_Details.Checked = True Then
                    GFName = "PurcReg_Det_Sep"
                ElseIf Rb_MW_Summary.Checked = True Then
                    GFName = "PurcReg_Sum_Sep"
                End If
            ElseIf MonthName = "AllVch_October" Then
                If Rb_MW_Details.Checked = True Then
                    GFName = "PurcReg_Det_Oct"
                ElseIf Rb_MW_Summary.Checked = True Then
                    GFName = "PurcReg_Sum_Oct"
                End If
            ElseIf MonthName = "AllVch_November" Then
                If Rb_MW_Details.Checked = True Then
                    GFName = "PurcReg_Det_Nov"
                ElseIf Rb_MW_Summary.Checked = True Then
                    GFName = "PurcReg_Sum_Nov"
                End If
            ElseIf MonthName = "AllVch_December" Then
                If Rb_MW_Details.Checked = True Then
                    GFName = "PurcReg_Det_Dec"
                ElseIf Rb_MW_Summary.Checked = True Then
                    GFName = "PurcReg_Sum_Dec"
                End If
            ElseIf MonthName = "AllVch_January" Then

                If Rb_MW_Details.Checked = True Then
                    GFName = "PurcReg_Det_Jan"
                ElseIf Rb_MW_Summary.Checked = True Then
                    GFName = "PurcReg_Sum_Jan"
                End If

            ElseIf MonthName = "AllVch_February" Then

                If Rb_MW_Details.Checked = True Then
                    GFName = "PurcReg_Det_Feb"
                ElseIf Rb_MW_Summary.Checked = True Then
                    GFName = "PurcReg_Sum_Feb"
                End If

            ElseIf MonthName = "AllVch_March" Then

                If Rb_MW_Details.Checked = True Then
                    GFName = "PurcReg_Det_March"
                ElseIf Rb_MW_Summary.Checked = True Then
                    GFName = "PurcReg_Sum_March"
                End If
            End If

            ' An empty grid still produces a sheet, holding only "No Records Found", and the
            ' method returns here. This return skips everything after it, including the deletion
            ' of test_Db.XML and the row 1 formatting at the very end.
            If DGV_DisplayExt.RowCount = 0 Then
                ' Worksheets.Add with the first argument left out and the second given places the
                ' new sheet after the active one. The new sheet becomes active, so ActiveSheet
                ' refers to it from here on.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim XLSht_AddedName = GlobalVariable1.GFName
                Try
                    ' The sheet name is looked up in GlobalVariable1.ListOfSheetNames by
                    ' GlobalVariable1.GFName. If the lookup or the rename fails, the sheet keeps
                    ' the name Excel gave it and is not added to Ary_SelectedMonthNames.
                    Dim XLSht_ListName As String = GlobalVariable1.ListOfSheetNames(XLSht_AddedName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = XLSht_ListName

                    'Code Added on 26 Mar 2024
                    'Adding Selected Month Names in An Array for Further YearEnd MonthName Sheet Protection
                    GlobalVariable1.Ary_SelectedMonthNames.Add(XLSht_ListName)
                    'Code Added on 26 Mar 2024 End
                Catch ex As Exception
                End Try
                Try
                    ' A1:XFD1048576 covers every cell of a current-format worksheet, so the whole
                    ' sheet is cleared before the message is written.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()

                    ' The message goes into A1, and the columns are autofitted so it is fully
                    ' visible.
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception
                End Try
                GlobalVariable1.EndProgressBar()
                Exit Sub
            End If

            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim XLSht_AddedName1 = GlobalVariable1.GFName
            Try
                Dim XLSht_ListName As String = GlobalVariable1.ListOfSheetNames(XLSht_AddedName1)
                Globals.ThisAddIn.Application.ActiveSheet.Name = XLSht_ListName

                'Code Added on 26 Mar 2024
                'Adding Selected Month Names in An Array for Further YearEnd MonthName Sheet Protection
                GlobalVariable1.Ary_SelectedMonthNames.Add(XLSht_ListName)
                'Code Added on 26 Mar 2024 End
            Catch ex As Exception
            End Try
            Try
                GlobalVariable1.Delimiters()

            Catch ex3 As Exception
            End Try

            ' Row 1 gets the grid's header texts in grid column order. The data is pasted from A2,
            ' so headers and values line up only because both come from that same order. The
            ' column-removal loop near the end matches on these texts, such as "Narration" and
            ' "Parent".
            Const cSTARTROW As Integer = 1
            For ColumnIndex As Integer = 0 To DGV_DisplayExt.Columns.Count - 1 Step 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(cSTARTROW, ColumnIndex + 1).Value = DGV_DisplayExt.Columns(ColumnIndex).HeaderText.ToString
            Next
            Dim XLSht_Temp As Object = Globals.ThisAddIn.Application.ActiveSheet
            XLSht_Temp.Range("A1", System.Reflection.Missing.Value).EntireRow.Font.Bold = True

            ' The grid is copied without headers. SelectAll plus GetClipboardContent gives every
            ' cell as tab-separated Unicode text, and putting it on the system clipboard replaces
            ' whatever was there. Pasting at A2 lets Excel split the text into cells, so the
            ' cleaned amounts arrive as cell values from row 2 down.
            DGV_DisplayExt.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            DGV_DisplayExt.SelectAll()
            Dim copy_data As String = TryCast(DGV_DisplayExt.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
            Clipboard.SetText(copy_data, TextDataFormat.UnicodeText)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
            Globals.ThisAddIn.Application.ActiveSheet.Paste()
            ReleaseObject1(XLSht_Temp)
            'Setting TabColor
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            ' Top and left alignment is applied to the whole used range first. The header row and
            ' the right-aligned columns are set after this, so those later settings take
            ' precedence.
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            ' Row 2 is selected first because FreezePanes splits at the current selection.
            ' Everything above row 2 stays visible while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            ' Each used column is checked after the autofit. A column wider than 80 is capped at
            ' 80 and set to wrap, so a long narration in column H autofitted to 140 ends up 80
            ' wide over several lines.
            For L_Col As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, L_Col + 1).entirecolumn.select()

                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, L_Col + 1).entirecolumn.WrapText = True
                End If

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, L_Col + 1).select()
            Next

            ' A2's entire column is column A. Cells(1, 4) to Cells(1, 6) are columns D, E and F.
            ' This right-aligns the date, the voucher number and both amount columns.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 1).select()
            Catch ex As Exception
            End Try
            Try
                ' Excel's built-in Comma style is applied to E:F, the two amount columns filled
                ' from grid columns 4 and 5.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception
            End Try

            ' TCells is the used-row count including the header, so each sort key runs from row 2
            ' to the last data row. With 50 data rows, TCells is 51 and the first key is A2:A51.
            ' The sheet name is read here so the sort can reach the sheet through Worksheets by
            ' name.
            Dim TCells As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Dim XLSht_LastNme As String = Globals.ThisAddIn.Application.ActiveSheet.Name
            'code added on 19 April 2023
            Try


                If Chk_MW_Trans_Parent.Checked = True Or Chk_MW_Trans_PriGrp.Checked = True Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:J" & TCells & "").Select()
                Else
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:H" & TCells & "").Select()
                End If
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Activate()

                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(XLSht_LastNme & "").Sort.SortFields.Clear()
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(XLSht_LastNme & "").Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("A2:A" & TCells & ""), _
                SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(XLSht_LastNme & "").Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("B2:B" & TCells & ""), _
                SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(XLSht_LastNme & "").Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("C2:C" & TCells & ""), _
    SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)

                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(XLSht_LastNme & "").Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("D2:D" & TCells & ""), _
                SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(XLSht_LastNme & "").Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("E2:E" & TCells & ""), _
                SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(XLSht_LastNme & "").Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("F2:F" & TCells & ""), _
    SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)

                With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(XLSht_LastNme & "").Sort
                    If Chk_MW_Trans_Parent.Checked = True Or Chk_MW_Trans_PriGrp.Checked = True Then
                        .SetRange(Globals.ThisAddIn.Application.ActiveSheet.Range("A1:J" & TCells & ""))
                    Else
                        .SetRange(Globals.ThisAddIn.Application.ActiveSheet.Range("A1:H" & TCells & ""))
                    End If
                    ' Header = xlYes keeps row 1 in place as the header row. MatchCase = False
                    ' makes text keys sort without regard to case.
                    .Header = XlYesNoGuess.xlYes
                    .MatchCase = False
                    .Orientation = Microsoft.Office.Interop.Excel.Constants.xlBoth
                    .SortMethod = XlSortMethod.xlPinYin
                    .Apply()
                End With
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                'code added on 19 April 2023
            Catch ex As Exception
            End Try

            Try
                ' In summary mode, every row whose column E is blank is deleted, so only lines
                ' whose amount carried "-" remain. Details mode keeps every row. SpecialCells
                ' throws when it finds no blank cell, and the inner Catch absorbs that.
                If Rb_MW_Details.Checked = True Then

                ElseIf Rb_MW_Summary.Checked = True Then
                    Try
                        ' EntireRow.Delete removes the whole row, including its ledger name, party
                        ' and any column F amount.
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("E").SpecialCells(XlCellType.xlCellTypeBlanks).EntireRow.Delete()
                    Catch ex As Exception
                    End Try
                End If
            Catch ex As Exception

            End Try
            ' Optional columns are removed by matching the row 1 header against "PartyLedgerName",
            ' "Narration", "PrimaryGroup" and "Parent" when the matching checkbox is unticked. The
            ' index runs from 20 down to 1, so deleting a column shifts only columns already
            ' checked. Only the first 20 columns are examined.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                Globals.ThisAddIn.Application.ScreenUpdating = False
                Const cSTARTROW_HeaderDelete As Integer = 20


                For iRow As Integer = cSTARTROW_HeaderDelete To 1 Step -1
                    If Chk_MW_PartyLedgerName.Checked = True Then

                    Else
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, iRow).Value = "PartyLedgerName" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(iRow).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    End If

                    If Chk_MW_Narration.Checked = True Then

                    Else
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, iRow).Value = "Narration" Then

                            Globals.ThisAddIn.Application.ActiveSheet.Columns(iRow).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    End If

                    If Chk_MW_Trans_PriGrp.Checked = True Then

                    Else
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, iRow).Value = "PrimaryGroup" Then

                            Globals.ThisAddIn.Application.ActiveSheet.Columns(iRow).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    End If

                    If Chk_MW_Trans_Parent.Checked = True Then

                    Else
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, iRow).Value = "Parent" Then

                            Globals.ThisAddIn.Application.ActiveSheet.Columns(iRow).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    End If
                Next
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            GlobalVariable1.EndProgressBar()

            Try
                ' test_Db.XML, which is read as the fallback when a reply fails to parse, is
                ' deleted only on this path. The empty-grid return and the error exits above leave
                ' it in place.
                If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try
            'FreezeHeaderRow
            GlobalVariable1.FreezeHeaderRow()

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' AutoFilter called with no arguments on A1 switches the filter arrows on or off for
            ' the region around A1.
            Globals.ThisAddIn.Application.Selection.AutoFilter()
        Catch ex As Exception
            ' This Catch restores screen updating and alerts. Any exception that escapes the main
            ' body ends up here, and the row 1 formatting below still runs afterwards.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
        ' These lines run after both the normal path and the Catch, centring and bolding row 1 of
        ' whichever sheet is active. They do not run after the early Exit Sub returns above.
        GlobalVariable1.EndProgressBar()

        'Set back to first cell
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

    End Sub


End Class
