' Fetches voucher records for each ledger checked in Chk_ListOfLedgers, turns them into one
' DataGridView row per ledger entry, and writes that grid to a new Excel worksheet. For each
' ledger, an XML collection request is built into RequestXML and the reply from
' Response_TallyRequest goes into Source_Comp. That reply is repaired, cleaned and parsed with
' XmlDocument, and its rows pile up in DGV_DisplayExt across all ledgers. When Chk_Parent or
' Chk_PrimaryGroup is checked, an ODBC query fills two more columns by matching ledger names. The
' grid then reaches the sheet through the clipboard, and formatting, column removal and the
' helpers FreezeHeaderRow, EmpCol and HormoniseColName run on the new active sheet.
Imports T_CAAT.GlobalVariable1
Imports WINCER_PF.processThread
Imports System.Xml
Imports Microsoft.Office.Interop
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.DBNull

Imports System.ComponentModel
Imports System.Windows.Forms.DataVisualization.Charting
Imports T_CAAT.Frm_UserStats.LicenseValidation

Imports Newtonsoft
Imports System.Net.Http
Imports System.Security.Cryptography
Imports Microsoft.Win32
Imports System.Management

Partial Public Class Frm_Assurance_MasterInfo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs as one long pass: request and parse for each ledger, an optional ledger lookup,
    ''' digit-only cleanup of the amount columns, then the sheet export. Most steps sit in empty
    ''' Catch blocks, so a failing step leaves cells blank or formatting undone instead of stopping
    ''' the run. The request stage is the exception: it aborts the whole method with a message.
    ''' </summary>
    Private Sub ListOfLedgersDetails4Vouchers()
        ' Redraws and Excel prompts are turned off so that the many select, paste and format calls
        ' below neither repaint the window nor stop on a confirmation dialog.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            ' SelectAll is given the ledger list before its CheckedItems are read in the loop
            ' below. Any exception it raises is ignored, and the loop then uses whatever items are
            ' checked.
            SelectAll(Chk_ListOfLedgers)
        Catch ex As Exception
        End Try

        ' The grid holds only this run's rows, which then build up across every checked ledger
        ' below.
        DGV_DisplayExt.Rows.Clear()
        ' Without a bound data source, the loops below can add rows with Rows.Add and set
        ' ColumnCount directly, which DataGridView refuses while it is data-bound.
        DGV_DisplayExt.DataSource = Nothing

        Try
            ' Declared outside the loop and reused for every ledger's reply.
            Dim Source_Comp As String = Nothing
            ' The progress indicator started here is ended through EndProgressBar, which is called
            ' once per ledger and again on the exit paths.
            StartProgressBar1()

            ' RequestXML is cleared only once, before the loop. On later ledgers it is overwritten
            ' only when one of the two source options is checked, and otherwise keeps the previous
            ' ledger's request.
            RequestXML = Nothing
            ' One request and one parse per checked ledger. The ledger's name becomes the CHILDOF
            ' value of the request, and all resulting rows go into the same grid.
            For Each LedgerItem In Chk_ListOfLedgers.CheckedItems
                Ledger = LedgerItem.ToString
                ' Tr_Led keeps the name as listed, before the escaping below changes Ledger. The
                ' request and the status text both use the escaped form.
                Tr_Led = Ledger

                ' "&" and double quotes are each handled on their own first. Among accented
                ' letters only the first matching branch runs, so at most one is rewritten. "&"
                ' must be escaped because the name is placed as text inside the request XML.
                ' Double quotes are dropped because the name sits between quote marks in
                ' CHILDOF. Accented letters are sent as numeric character references, e.g. "ô"
                ' becomes "&#244;", so the request carries them as plain ASCII.
                If Ledger.Contains("&") Then
                    Try
                        Ledger = Ledger.Replace("&", "&amp;")
                    Catch ex As Exception
                    End Try
                End If
                If Ledger.Contains(Chr(34)) Then
                    Try
                        Ledger = Ledger.Replace(Chr(34), "")
                    Catch ex As Exception
                    End Try
                End If
                ' This chain must stay after the "&" escape. If "&" were escaped afterwards, a
                ' reference such as "&#244;" would turn into "&amp;#244;" and the letter would not
                ' arrive as intended.
                If Ledger.Contains("Â") Then
                    Try
                        Ledger = Ledger.Replace("Â", "&#194;")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("Ĉ") Then
                    Try
                        Ledger = Ledger.Replace("Ĉ", "&#264;")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("Ê") Then
                    Try
                        Ledger = Ledger.Replace("Ê", "&#202;")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("Ĝ") Then
                    Try
                        Ledger = Ledger.Replace("Ĝ", "&#284;")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("Ĥ") Then
                    Try
                        Ledger = Ledger.Replace("Ĥ", "&#292;")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("Î") Then
                    Try
                        Ledger = Ledger.Replace("Î", "&#206;")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("Ĵ") Then
                    Try
                        Ledger = Ledger.Replace("Ĵ", "&#308;")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("Ô") Then
                    Try
                        Ledger = Ledger.Replace("Ô", "&#212;")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("Ŝ") Then
                    Try
                        Ledger = Ledger.Replace("Ŝ", "&#348;")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("Û") Then
                    Try
                        Ledger = Ledger.Replace("Û", "&#219;")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("Ŵ") Then
                    Try
                        Ledger = Ledger.Replace("Ŵ", "&#372;")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("Ŷ") Then
                    Try
                        Ledger = Ledger.Replace("Ŷ", "&#374;")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("Ẑ") Then
                    ' Ẑ and ẑ lie outside Latin-1, so their references use the larger code points
                    ' 7824 and 7825.
                    Try
                        Ledger = Ledger.Replace("Ẑ", "&#7824;")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("â") Then
                    Try
                        Ledger = Ledger.Replace("â", "&#226;")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("ĉ") Then
                    Try
                        Ledger = Ledger.Replace("ĉ", "&#265;")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("ê") Then
                    Try
                        Ledger = Ledger.Replace("ê", "&#234;")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("ĝ") Then
                    Try
                        Ledger = Ledger.Replace("ĝ", "&#285;")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("ĥ") Then
                    Try
                        Ledger = Ledger.Replace("ĥ", "&#293;")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("î") Then
                    Try
                        Ledger = Ledger.Replace("î", "&#238;")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("ĵ") Then
                    Try
                        Ledger = Ledger.Replace("ĵ", "&#309;")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("ô") Then
                    Try
                        Ledger = Ledger.Replace("ô", "&#244;")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("ŝ") Then
                    Try
                        Ledger = Ledger.Replace("ŝ", "&#349;")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("û") Then
                    Try
                        Ledger = Ledger.Replace("û", "&#251;")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("ŵ") Then
                    Try
                        Ledger = Ledger.Replace("ŵ", "&#373;")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("ŷ") Then
                    Try
                        Ledger = Ledger.Replace("ŷ", "&#375;")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("ẑ") Then
                    Try
                        Ledger = Ledger.Replace("ẑ", "&#7825;")
                    Catch ex As Exception
                    End Try
                Else
                    Ledger = Ledger
                End If
                ' Building the request and calling Response_TallyRequest share this Try. Any
                ' exception from them ends the whole method through the Catch further down, not
                ' just this ledger.
                Try
                    ' Both source options build identical request text. The dates run from 1 April
                    ' of gReMinVal to 31 March of gReMaxVal in day/month/year form: for example,
                    ' gReMinVal 2022 and gReMaxVal 2023 give "01/04/2022" to "31/03/2023", each
                    ' wrapped in quote marks.
                    If Rb_TallyGateway.Checked = True Then

                        ' The collection asks for voucher records that are children of the quoted
                        ' ledger name and fetches the listed fields. The parse below reads them
                        ' from /ENVELOPE/BODY/DATA/COLLECTION/VOUCHER in the reply.
                        RequestXML = "<ENVELOPE>" +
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
                                          "<SVFROMDATE TYPE=" + Chr(34) + "Date" + Chr(34) + ">" + Chr(34) + "01/04/" + gReMinVal + Chr(34) + "</SVFROMDATE>" +
                                          "<SVTODATE TYPE=" + Chr(34) + "Date" + Chr(34) + ">" + Chr(34) + "31/03/" + gReMaxVal + Chr(34) + "</SVTODATE>" +
                                          "</STATICVARIABLES>" +
                                          "<TDL>" +
                                              "<TDLMESSAGE>" +
                                              "<COLLECTION NAME=" + Chr(34) + "Vouchers of Party" + Chr(34) + " ISMODIFY=" + Chr(34) + "No" + Chr(34) + ">" +
                                              "<TYPE>VOUCHERS:LEDGER</TYPE>" +
                                              "<CHILDOF>" + Chr(34) + Ledger + Chr(34) + "</CHILDOF>" +
                                              "<FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH>" +
                                          "</COLLECTION>" +
                                              "</TDLMESSAGE>" +
                                          "</TDL>" +
                                          "</DESC>" +
                                          "</BODY>" +
                                          "</ENVELOPE>"
                    ElseIf Rb_Custom.Checked = True Then
                        RequestXML = "<ENVELOPE>" +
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
                                          "<SVFROMDATE TYPE=" + Chr(34) + "Date" + Chr(34) + ">" + Chr(34) + "01/04/" + gReMinVal + Chr(34) + "</SVFROMDATE>" +
                                          "<SVTODATE TYPE=" + Chr(34) + "Date" + Chr(34) + ">" + Chr(34) + "31/03/" + gReMaxVal + Chr(34) + "</SVTODATE>" +
                                          "</STATICVARIABLES>" +
                                          "<TDL>" +
                                              "<TDLMESSAGE>" +
                                              "<COLLECTION NAME=" + Chr(34) + "Vouchers of Party" + Chr(34) + " ISMODIFY=" + Chr(34) + "No" + Chr(34) + ">" +
                                              "<TYPE>VOUCHERS:LEDGER</TYPE>" +
                                              "<CHILDOF>" + Chr(34) + Ledger + Chr(34) + "</CHILDOF>" +
                                              "<FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH>" +
                                          "</COLLECTION>" +
                                              "</TDLMESSAGE>" +
                                          "</TDL>" +
                                          "</DESC>" +
                                          "</BODY>" +
                                          "</ENVELOPE>"
                    End If
                    ' Cleared right before the call, so the Nothing check further down sees only
                    ' this ledger's reply.
                    Source_Comp = Nothing
                    Source_Comp = Response_TallyRequest()
                    Try
                        ' The reply is repaired according to which reference went into the request
                        ' name. Every "?" and every U+FFFD replacement character in the whole
                        ' reply becomes that one letter, not only those inside the name. For
                        ' example, ledger "Côte" is sent as "C&#244;te", so "C?te" in the reply
                        ' becomes "Côte", but a "?" in any narration of the same reply also
                        ' becomes "ô".
                        If Ledger.Contains("&#194;") Then
                            Try
                                Source_Comp = Source_Comp.Replace("?", "Â")
                            Catch ex As Exception
                            End Try
                            Try
                                Source_Comp = Source_Comp.Replace("�", "Â")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#264;") Then
                            Try
                                Source_Comp = Source_Comp.Replace("?", "Ĉ")
                            Catch ex As Exception
                            End Try
                            Try
                                Source_Comp = Source_Comp.Replace("�", "Ĉ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#202;") Then
                            Try
                                Source_Comp = Source_Comp.Replace("?", "Ê")
                            Catch ex As Exception
                            End Try
                            Try
                                Source_Comp = Source_Comp.Replace("�", "Ê")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#284;") Then
                            Try
                                Source_Comp = Source_Comp.Replace("?", "Ĝ")
                            Catch ex As Exception
                            End Try
                            Try
                                Source_Comp = Source_Comp.Replace("�", "Ĝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#292;") Then
                            Try
                                Source_Comp = Source_Comp.Replace("?", "Ĥ")
                            Catch ex As Exception
                            End Try
                            Try
                                Source_Comp = Source_Comp.Replace("�", "Ĥ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#206;") Then
                            Try
                                Source_Comp = Source_Comp.Replace("?", "Î")
                            Catch ex As Exception
                            End Try
                            Try
                                Source_Comp = Source_Comp.Replace("�", "Î")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#308;") Then
                            Try
                                Source_Comp = Source_Comp.Replace("?", "Ĵ")
                            Catch ex As Exception
                            End Try
                            Try
                                Source_Comp = Source_Comp.Replace("�", "Ĵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#212;") Then
                            Try
                                Source_Comp = Source_Comp.Replace("?", "Ô")
                            Catch ex As Exception
                            End Try
                            Try
                                Source_Comp = Source_Comp.Replace("�", "Ô")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#348;") Then
                            Try
                                Source_Comp = Source_Comp.Replace("?", "Ŝ")
                            Catch ex As Exception
                            End Try
                            Try
                                Source_Comp = Source_Comp.Replace("�", "Ŝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#219;") Then
                            Try
                                Source_Comp = Source_Comp.Replace("?", "Û")
                            Catch ex As Exception
                            End Try
                            Try
                                Source_Comp = Source_Comp.Replace("�", "Û")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#372;") Then
                            Try
                                Source_Comp = Source_Comp.Replace("?", "Ŵ")
                            Catch ex As Exception
                            End Try
                            Try
                                Source_Comp = Source_Comp.Replace("�", "Ŵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#374;") Then
                            Try
                                Source_Comp = Source_Comp.Replace("?", "Ŷ")
                            Catch ex As Exception
                            End Try
                            Try
                                Source_Comp = Source_Comp.Replace("�", "Ŷ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#7824;") Then
                            Try
                                Source_Comp = Source_Comp.Replace("?", "Ẑ")
                            Catch ex As Exception
                            End Try
                            Try
                                Source_Comp = Source_Comp.Replace("�", "Ẑ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#226;") Then
                            Try
                                Source_Comp = Source_Comp.Replace("?", "â")
                            Catch ex As Exception
                            End Try
                            Try
                                Source_Comp = Source_Comp.Replace("�", "â")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#265;") Then
                            Try
                                Source_Comp = Source_Comp.Replace("?", "ĉ")
                            Catch ex As Exception
                            End Try
                            Try
                                Source_Comp = Source_Comp.Replace("�", "ĉ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#234;") Then
                            Try
                                Source_Comp = Source_Comp.Replace("?", "ê")
                            Catch ex As Exception
                            End Try
                            Try
                                Source_Comp = Source_Comp.Replace("�", "ê")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#285;") Then
                            Try
                                Source_Comp = Source_Comp.Replace("?", "ĝ")
                            Catch ex As Exception
                            End Try
                            Try
                                Source_Comp = Source_Comp.Replace("�", "ĝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#293;") Then
                            Try
                                Source_Comp = Source_Comp.Replace("?", "ĥ")
                            Catch ex As Exception
                            End Try
                            Try
                                Source_Comp = Source_Comp.Replace("�", "ĥ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#238;") Then
                            Try
                                Source_Comp = Source_Comp.Replace("?", "î")
                            Catch ex As Exception
                            End Try
                            Try
                                Source_Comp = Source_Comp.Replace("�", "î")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#309;") Then
                            Try
                                Source_Comp = Source_Comp.Replace("?", "ĵ")
                            Catch ex As Exception
                            End Try
                            Try
                                Source_Comp = Source_Comp.Replace("�", "ĵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#244;") Then
                            Try
                                Source_Comp = Source_Comp.Replace("?", "ô")
                            Catch ex As Exception
                            End Try
                            Try
                                Source_Comp = Source_Comp.Replace("�", "ô")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#349;") Then
                            Try
                                Source_Comp = Source_Comp.Replace("?", "ŝ")
                            Catch ex As Exception
                            End Try
                            Try
                                Source_Comp = Source_Comp.Replace("�", "ŝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#251;") Then
                            Try
                                Source_Comp = Source_Comp.Replace("?", "û")
                            Catch ex As Exception
                            End Try
                            Try
                                Source_Comp = Source_Comp.Replace("�", "û")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#373;") Then
                            Try
                                Source_Comp = Source_Comp.Replace("?", "ŵ")
                            Catch ex As Exception
                            End Try
                            Try
                                Source_Comp = Source_Comp.Replace("�", "ŵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#375;") Then
                            Try
                                Source_Comp = Source_Comp.Replace("?", "ŷ")
                            Catch ex As Exception
                            End Try

                            Try
                                Source_Comp = Source_Comp.Replace("�", "ŷ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#7825;") Then
                            Try
                                Source_Comp = Source_Comp.Replace("?", "ẑ")
                            Catch ex As Exception
                            End Try

                            Try
                                Source_Comp = Source_Comp.Replace("�", "ẑ")
                            Catch ex As Exception
                            End Try
                        Else

                            ' With no encoded letter in the name, every "?" in the reply is
                            ' deleted, so a value "Paid?" becomes "Paid". U+FFFD characters are
                            ' left unchanged on this path.
                            Source_Comp = Source_Comp.Replace("?", "")
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        HttpReplace()
                    Catch ex As Exception
                    End Try

                Catch ex As Exception
                    ' A failure while building or fetching stops the whole run, not just this
                    ' ledger. Rows already gathered for earlier ledgers are never written to a
                    ' sheet, and this Exit Sub also skips ShtArrangement.Add at the end of the
                    ' method.
                    EndProgressBar()
                    MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
                EndProgressBar()
                ' The message shows the escaped name, e.g. "A &amp; B".
                WINCER_PF.processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")
                ' Comparing a string to Nothing with "=" treats Nothing as "", so an empty
                ' response is also skipped here. The loop moves on to the next ledger.
                If Source_Comp = Nothing Then
                    EndProgressBar()
                    Continue For
                End If
                Try
                    Dim input As String = Source_Comp
                    ' Encoded line breaks and &quot; are removed with no replacement. Text
                    ' split over lines is joined with no separator, and quote marks vanish
                    ' from the values.
                    Dim rx As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    Dim output As String = rx.Replace(input, "")
                    Source_Comp = output
                Catch ex As Exception
                End Try
                Try
                    ' Chr(5) is a control character that XML 1.0 does not allow in a document, so
                    ' XmlDocument.Load would reject the reply if it stayed. A space keeps the
                    ' neighbouring words apart.
                    Source_Comp = Source_Comp.Replace(Chr(5), " ")
                Catch ex As Exception
                End Try
                Try
                    ' A new document is built per ledger. A failure anywhere inside this Try,
                    ' including both loads failing, silently drops the rest of this ledger's
                    ' vouchers and moves on to the next ledger.
                    Dim xDoc As New XmlDocument
                    Try
                        xDoc.Load(New StringReader(Source_Comp))
                    Catch ex As Exception
                        ' When parsing from memory throws, GetNewXMLFile receives the reply and
                        ' the document is then loaded from test_Db.XML under
                        ' pfFolderPath\WINCER\T_CAAT. That same file is deleted after the sheet is
                        ' built.
                        GetNewXMLFile(Source_Comp)
                        xDoc.Load(pfFolderPath & "\WINCER\T_CAAT\" & "test_Db.XML")
                    End Try
                    ' Only VOUCHER elements at exactly this absolute path are read. A reply with a
                    ' different envelope gives an empty list and no rows for this ledger.
                    Dim Vchresults As XmlNodeList = xDoc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")
                    For Each Vchnode As XmlNode In Vchresults
                        ' Each voucher's fields start empty, so a voucher missing a field still
                        ' produces a row with blank cells. IsOptional starts as "NO", so the
                        ' voucher number is left unmarked unless ISOPTIONAL is read as "yes".
                        Dim VchDate As String = ""

                        Dim VchType As String = ""
                        Dim VchNumber As String = ""


                        Dim VchDt As String = Nothing
                        Dim IsOptional$ = "NO"

                        ' One Try covers the reads in the order DATE, VOUCHERTYPENAME,
                        ' VOUCHERNUMBER, ISOPTIONAL. SelectSingleNode returns Nothing for a
                        ' missing child, and the InnerText call on it then throws, so every later
                        ' field keeps its default. A voucher missing DATE therefore also gets a
                        ' blank type and number and is never tested for Attendance.
                        Try
                            VchDate = Vchnode.SelectSingleNode("DATE").InnerText
                            VchType = Vchnode.SelectSingleNode("VOUCHERTYPENAME").InnerText
                            Try
                                ' Attendance vouchers are skipped entirely and add no row.
                                ' Continue For moves straight to the next VOUCHER node.
                                If VchType = "Attendance" Then Continue For
                            Catch ex As Exception
                            End Try
                            VchNumber = Vchnode.SelectSingleNode("VOUCHERNUMBER").InnerText
                            IsOptional = Vchnode.SelectSingleNode("ISOPTIONAL").InnerText

                            ' The flag is compared case-insensitively, so "Yes" and "YES" both
                            ' mark the number. For example, "17" becomes "(Optional) 17".
                            If LCase(IsOptional) = LCase("Yes") Then
                                VchNumber = "(Optional) " & VchNumber
                            End If
                        Catch ex As Exception
                        End Try
                        Try
                            ' An empty VchDate skips this block. DATE is read as yyyyMMdd.
                            If VchDate IsNot Nothing AndAlso VchDate <> "" Then
                                ' DATE is split as yyyyMMdd, so "20230415" gives "15", "04" and
                                ' "2023". CDate on "15/04/2023" acts only as a check, because the
                                ' next line replaces its result. CDate follows the current culture
                                ' and can throw under a month-first culture; in that case the
                                ' Catch builds the same text.
                                VchDt = CDate(VchDate.Substring(6, 2) & "/" & VchDate.Substring(4, 2) & "/" & VchDate.Substring(0, 4))
                                ' The shown date is the day, then the text getMonthName returns
                                ' for the two month digits, then the year: for example, "15 " &
                                ' getMonthName("04") & " 2023".
                                VchDt = VchDate.Substring(6, 2) & " " & getMonthName(VchDate.Substring(4, 2)) & " " & VchDate.Substring(0, 4)
                            End If
                        Catch ex As Exception
                            ' Builds the same text as the Try path. A DATE shorter than eight
                            ' characters makes Substring throw here as well, and only the
                            ' per-ledger Try catches that, which ends this ledger's remaining
                            ' vouchers.
                            VchDt = VchDate.Substring(6, 2) & " " & getMonthName(VchDate.Substring(4, 2)) & " " & VchDate.Substring(0, 4)

                        End Try
                        ' ColumnCount is set to eight before every Rows.Add. The first call
                        ' creates the columns in the unbound grid, and later calls change nothing.
                        ' In order, the columns hold: date, ledger name, voucher type, voucher
                        ' number, amount with a minus sign, amount without one, parent, and
                        ' primary group.
                        Try
                            DGV_DisplayExt.Refresh()
                            DGV_DisplayExt.ColumnCount = 8
                        Catch ex As Exception
                        End Try
                        ' This is the voucher's first row. The first ledger entry found in any of
                        ' the three lists below fills its name and amount, and each further entry
                        ' gets its own row.
                        DGV_DisplayExt.Rows.Add()
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = VchDt
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VchType
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VchNumber


                        Dim LEDGERENTRIES As XmlNodeList = Vchnode.SelectNodes("LEDGERENTRIES.LIST")
                        ' Sequence counts entries across LEDGERENTRIES.LIST, ALLLEDGERENTRIES.LIST
                        ' and the inventory allocations together and is not reset between the
                        ' three loops. For example, a voucher with no LEDGERENTRIES.LIST and three
                        ' ALLLEDGERENTRIES.LIST gives three rows: the first entry fills the row
                        ' added above, and the other two add rows. A voucher with no entries at
                        ' all keeps one row with a blank name and blank amounts.
                        Dim Sequence = 0
                        For Each LEDGERENTRIESList As XmlNode In LEDGERENTRIES
                            If Sequence = 0 Then
                                Dim LedgerName As String = ""
                                Dim Amount = ""

                                Try
                                    ' A missing LEDGERNAME leaves both the name and the amount
                                    ' empty. A missing AMOUNT keeps the name but leaves the amount
                                    ' empty, and that empty amount then lands in cell 5.
                                    LedgerName = LEDGERENTRIESList.SelectSingleNode("LEDGERNAME").InnerText
                                    Amount = LEDGERENTRIESList.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerName

                                ' The minus sign decides the column: amounts containing "-" go to
                                ' cell 4, all others to cell 5. When the text contains "=", only
                                ' the part after the first "=" is kept. For example, "A = -₹
                                ' 800.00" splits into "A " and " -₹ 800.00", and removing "-₹ "
                                ' leaves " 800.00". A plain "-800.00" becomes "800.00".
                                If Amount.Contains("-") Then
                                    If Amount.Contains("=") Then
                                        ' Split the string based on "="
                                        Dim amountarray As String() = Amount.Split("="c)
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = amountarray(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount.Replace("-", "")
                                    End If

                                Else

                                    ' Same split for amounts without a minus. Only " ₹ " with its
                                    ' surrounding spaces is removed here, and any other leftover
                                    ' characters are stripped by the digit filter further down.
                                    If Amount.Contains("=") Then
                                        Dim amountarray As String() = Amount.Split("="c)
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = amountarray(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount
                                    End If
                                End If
                            Else
                                ' Every later entry opens a new row and copies the voucher's date,
                                ' type and number into it, so each row stands on its own once
                                ' exported.
                                Try
                                    DGV_DisplayExt.Refresh()
                                    DGV_DisplayExt.ColumnCount = 8
                                Catch ex As Exception
                                End Try
                                DGV_DisplayExt.Rows.Add()
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = VchDt
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VchType
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VchNumber
                                Dim LedgerName = ""
                                Dim Amount = ""

                                Try
                                    LedgerName = LEDGERENTRIESList.SelectSingleNode("LEDGERNAME").InnerText
                                    Amount = LEDGERENTRIESList.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerName

                                If Amount.Contains("-") Then
                                    If Amount.Contains("=") Then
                                        ' Split the string based on "="
                                        Dim amountarray As String() = Amount.Split("="c)
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = amountarray(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount.Replace("-", "")
                                    End If
                                Else
                                    If Amount.Contains("=") Then
                                        Dim amountarray As String() = Amount.Split("="c)
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = amountarray(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount
                                    End If
                                End If
                            End If

                            Sequence = Sequence + 1
                        Next
                        ' This Try guards only the ALLLEDGERENTRIES.LIST loop. An exception
                        ' part-way through stops the remaining entries of that list for this
                        ' voucher, but the inventory allocations below are still read.
                        Try

                            Dim ALLLEDGERENTRIES As XmlNodeList = Vchnode.SelectNodes("ALLLEDGERENTRIES.LIST")

                            For Each ALLLEDGERENTRIESList As XmlNode In ALLLEDGERENTRIES
                                ' Sequence is still 0 only when LEDGERENTRIES.LIST had no entries.
                                ' In that case the first entry here fills the row already added
                                ' for the voucher.
                                If Sequence = 0 Then
                                    Dim LedgerName As String = ""
                                    Dim Amount As String = ""
                                    Try
                                        LedgerName = ALLLEDGERENTRIESList.SelectSingleNode("LEDGERNAME").InnerText
                                        Amount = ALLLEDGERENTRIESList.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerName

                                    If Amount.Contains("-") Then
                                        If Amount.Contains("=") Then
                                            ' Split the string based on "="
                                            Dim amountarray As String() = Amount.Split("="c)
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = amountarray(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount.Replace("-", "")
                                        End If

                                    Else
                                        If Amount.Contains("=") Then
                                            Dim amountarray As String() = Amount.Split("="c)
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = amountarray(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount
                                        End If
                                    End If
                                Else
                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 8
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows.Add()
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = VchDt
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VchType
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VchNumber
                                    Dim LedgerName = ""
                                    Dim Amount = ""
                                    Try
                                        LedgerName = ALLLEDGERENTRIESList.SelectSingleNode("LEDGERNAME").InnerText
                                        Amount = ALLLEDGERENTRIESList.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerName

                                    If Amount.Contains("-") Then
                                        If Amount.Contains("=") Then
                                            ' Split the string based on "="
                                            Dim amountarray As String() = Amount.Split("="c)
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = amountarray(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount.Replace("-", "")
                                        End If

                                    Else
                                        If Amount.Contains("=") Then
                                            Dim amountarray As String() = Amount.Split("="c)
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = amountarray(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount
                                        End If
                                    End If
                                End If

                                Sequence = Sequence + 1
                            Next
                        Catch ex As Exception
                        End Try

                        Try

                            ' Ledger allocations nested under each inventory entry are reached
                            ' through this relative path. They follow the same column rules as the
                            ' two lists above.
                            Dim INVENTORYENTRIES As XmlNodeList = Vchnode.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")

                            For Each INVENTORYENTRIESList As XmlNode In INVENTORYENTRIES
                                ' Reached with Sequence 0 only when neither earlier list had any
                                ' entries.
                                If Sequence = 0 Then
                                    Dim LedgerName As String = ""
                                    Dim Amount = ""

                                    Try
                                        LedgerName = INVENTORYENTRIESList.SelectSingleNode("LEDGERNAME").InnerText
                                        Amount = INVENTORYENTRIESList.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerName

                                    If Amount.Contains("-") Then
                                        If Amount.Contains("=") Then
                                            ' Split the string based on "="
                                            Dim amountarray As String() = Amount.Split("="c)
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = amountarray(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount.Replace("-", "")
                                        End If
                                    Else
                                        If Amount.Contains("=") Then
                                            Dim amountarray As String() = Amount.Split("="c)
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = amountarray(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount
                                        End If
                                    End If
                                Else
                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 8
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows.Add()
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = VchDt
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VchType
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VchNumber
                                    Dim LedgerName = ""
                                    Dim Amount = ""

                                    Try
                                        LedgerName = INVENTORYENTRIESList.SelectSingleNode("LEDGERNAME").InnerText
                                        Amount = INVENTORYENTRIESList.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerName

                                    If Amount.Contains("-") Then
                                        If Amount.Contains("=") Then
                                            ' Split the string based on "="
                                            Dim amountarray As String() = Amount.Split("="c)
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = amountarray(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount.Replace("-", "")
                                        End If
                                    Else
                                        If Amount.Contains("=") Then
                                            Dim amountarray As String() = Amount.Split("="c)
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = amountarray(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount
                                        End If
                                    End If
                                End If

                                Sequence = Sequence + 1

                            Next
                        Catch ex As Exception
                        End Try

                    Next
                Catch ex As Exception
                End Try

            Next

            ' The parent and primary group cells are filled only when either option is checked.
            ' Otherwise cells 6 and 7 stay empty, and the unchecked columns are deleted from the
            ' sheet later.
            If Chk_Parent.Checked = True Or Chk_PrimaryGroup.Checked = True Then
                Try

                    Dim con1 As New Odbc.OdbcConnection
                    Dim table As New DataTable
                    Try
                        ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, and it picks
                        ' the matching ODBC data source name. Both names connect on port 9000 of
                        ' the local machine.
                        If IntPtr.Size = 4 Then
                            con1 = New Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")

                        ElseIf IntPtr.Size = 8 Then
                            con1 = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                        End If
                    Catch ex As Exception
                    End Try

                    Dim query As String = ""

                    ' Each result row holds a ledger name, its parent and its primary group. They
                    ' are read by position below as row(0), row(1) and row(2).
                    query = "Select $Name,$Parent,$_PrimaryGroup from ListofAllLedgers"

                    ' Open sits outside the inner Try but inside the outer one, so a connection
                    ' failure skips the whole lookup and the export continues with those columns
                    ' blank.
                    con1.Open()
                    Try
                        Dim sda As New Odbc.OdbcDataAdapter(query, con1)

                        sda.Fill(table)
                    Finally
                        ' The connection is closed and disposed even when Fill throws. The Fill
                        ' exception then reaches the outer Catch, and the lookup is skipped.
                        con1.Close()
                        con1.Dispose()
                    End Try

                    ' Every result row is compared with every grid row, so the work grows with the
                    ' number of ledgers times the number of rows. Names match case-insensitively
                    ' against grid cell 1, and when two result rows match the same grid row, the
                    ' later one wins. Grid rows whose name is not found keep cells 6 and 7 empty.
                    For Each row As DataRow In table.Rows
                        For k = 0 To DGV_DisplayExt.RowCount - 1

                            If LCase(row(0)) = LCase(DGV_DisplayExt.Rows(k).Cells(1).Value) Then
                                DGV_DisplayExt.Rows(k).Cells(6).Value = row(1)
                                DGV_DisplayExt.Rows(k).Cells(7).Value = row(2)
                            End If
                        Next
                    Next
                Catch ex As Exception
                End Try
            End If
            Try
                ' Both amount columns are reduced to digits and dots, so Excel reads them as
                ' numbers after the paste. For example, " 8,000.00" becomes "8000.00".
                For i As Integer = 0 To DGV_DisplayExt.Rows.Count - 1 Step +1
                    If DGV_DisplayExt.Rows(i).Cells(4).Value IsNot Nothing Then
                        DGV_DisplayExt.Rows(i).Cells(4).Value = DGV_DisplayExt.Rows(i).Cells(4).Value.ToString.Replace("-", "")
                        Dim sam As String = DGV_DisplayExt.Rows(i).Cells(4).Value
                        ' An empty string compares equal to Nothing here, so empty cells skip the
                        ' filter. For Each walks the string as it was when the loop began. Each
                        ' Replace removes every copy of the current character at once, so later
                        ' copies are already gone from sam.
                        If sam <> Nothing Then
                            For Each c As Char In sam
                                Select Case c
                                    Case "0" To "9", "."
                                    Case Else
                                        sam = sam.Replace(c, String.Empty)
                                End Select
                            Next
                        End If
                        DGV_DisplayExt.Rows(i).Cells(4).Value = sam

                    End If
                    ' Cell 5 only ever receives amounts without a "-", so only the digit filter is
                    ' applied to it.
                    If DGV_DisplayExt.Rows(i).Cells(5).Value IsNot Nothing Then
                        Dim sam As String = DGV_DisplayExt.Rows(i).Cells(5).Value
                        If sam <> Nothing Then
                            For Each c As Char In sam
                                Select Case c
                                    Case "0" To "9", "."
                                    Case Else
                                        sam = sam.Replace(c, String.Empty)
                                End Select
                            Next
                        End If
                        DGV_DisplayExt.Rows(i).Cells(5).Value = sam

                    End If
                Next
            Catch ex As Exception
            End Try

            ' This right alignment affects only the grid on the form. The sheet's alignment is set
            ' separately after the paste.
            DGV_DisplayExt.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_DisplayExt.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            ' With no rows, a sheet is still created, holding only "No Records Found" in bold.
            ' This Exit Sub is inside the outer Try, so it skips ShtArrangement.Add at the end of
            ' the method, and test_Db.XML is not deleted on this path.
            If DGV_DisplayExt.RowCount = 0 Then
                EndProgressBar()

                Dim objSheet As Object
                ' Worksheets.Add places the new sheet after the active one and makes it active,
                ' which is why the renaming and writing below go through ActiveSheet.
                objSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name()))
                Dim EmptyShtName As String = GFName
                Try
                    ' The name is "Vch_" plus whatever ListOfSheetNames returns for GFName. If
                    ' Excel rejects it, for example because it is longer than 31 characters or
                    ' already exists in the workbook, the error is ignored and the sheet keeps its
                    ' default name. SheetFileName is still updated either way.
                    SheetFileName = ListOfSheetNames(EmptyShtName)
                    Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
                Catch ex As Exception
                End Try

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.Font.Bold = True

                Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
                Exit Sub
            End If

            Tr_Bal = "No"

            Dim obj As Object
            ' Same sheet creation and naming as in the empty case. obj is later passed to
            ' releaseObject1.
            obj = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name()))
            Dim ShtName As String = GFName

            Try
                SheetFileName = ListOfSheetNames(ShtName)
                Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
            Catch ex As Exception
            End Try
            Try
                Delimiters()
            Catch ex As Exception
            End Try

            ' Row 1 gets the grid's header texts. The clipboard copy below leaves headers out, so
            ' the data starts at A2.
            For i = 0 To DGV_DisplayExt.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = DGV_DisplayExt.Columns(i).HeaderText.ToString()
            Next

            With Globals.ThisAddIn.Application.ActiveSheet.Range("A1")
                .EntireRow.Font.Bold = True
            End With
            ' The cells travel to the sheet through the Windows clipboard as tab-separated Unicode
            ' text, which replaces whatever the user had on the clipboard. SelectAll is needed
            ' because GetClipboardContent copies only the selected cells.
            DGV_DisplayExt.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText

            DGV_DisplayExt.SelectAll()
            Dim dataObj As DataObject = DGV_DisplayExt.GetClipboardContent()
            Dim s = TryCast(dataObj.GetData(DataFormats.UnicodeText), String)
            Clipboard.SetText(s, TextDataFormat.UnicodeText)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
            ' Pasting at A2 lets Excel convert each text cell, so the cleaned amounts arrive as
            ' numbers.
            Globals.ThisAddIn.Application.ActiveSheet.Paste

            releaseObject1(obj)

            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            ' The used range is aligned top and left. The header row and several columns are
            ' realigned further down, and the later settings win.
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft

            ' Selecting row 2 before setting FreezePanes freezes everything above it, which keeps
            ' the header row visible while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            With Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1)
                .Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter


            End With

            With Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1)
                .EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter


            End With


            With Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1)
                .entirerow.font.bold = True

            End With
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            ' Columns that autofit wider than 80 are capped at 80 and set to wrap. For example, a
            ' column autofitted to 120 ends at 80 with its text spread over several lines.
            For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select

            Next
            Try
                ' Column A (the date) and columns D to F become right aligned, which replaces the
                ' left alignment set for column A above. Columns G and H stay left aligned.
                ' Application.Cells refers to the active sheet, which is still the new one.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 7).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.Cells(1, 8).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.Cells(1, 1).Select
            Catch ex As Exception
            End Try
            Try
                ' Columns E and F hold the two amount columns and get Excel's built-in Comma
                ' style.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try

            ' H is deleted before G. If G were deleted first, the primary group column would shift
            ' from H into G, and removing H:H afterwards would then leave it in place.
            Try
                If Not Chk_PrimaryGroup.Checked Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("H:H").Delete
                End If
            Catch ex As Exception

            End Try
            Try
                If Not Chk_Parent.Checked Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("G:G").Delete
                End If
            Catch ex As Exception

            End Try


            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select
            EndProgressBar()
            Try
                ' The file used by the parse fallback is removed once the sheet is built. A failed
                ' delete is ignored.
                If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & "test_Db.XML") = True Then
                    System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\" & "test_Db.XML")
                End If
            Catch ex As Exception
            End Try
            FreezeHeaderRow()
            ' EmpCol and HormoniseColName share one Try, so an exception in EmpCol also skips
            ' HormoniseColName.
            Try
                EmpCol()
                HormoniseColName()

            Catch ex As Exception

            End Try


            ' AutoFilter called on A1 applies to the contiguous range around it, which puts filter
            ' buttons on the header row.
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            Globals.ThisAddIn.Application.Selection.AutoFilter()
        Catch ex As Exception

        End Try
        ' This runs after the outer Try, so an error inside that Try still records whatever sheet
        ' is active at that point. The early Exit Sub paths skip it.
        ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
        EndProgressBar()


    End Sub

End Class
