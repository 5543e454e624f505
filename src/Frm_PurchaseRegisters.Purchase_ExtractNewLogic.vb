' Pulls purchase vouchers from an accounting server as XML, flattens them into DGV_PurchaseExtract
' with one grid row per ledger line, and publishes the grid as a formatted new worksheet in the
' active Excel workbook. Control runs in one pass: check the dates, build RequestXML and copy it
' into gReSecFld before calling Response_TallyRequest, clean the reply, then parse it. If the text
' does not load, parsing falls back to GetNewXMLFile and a temporary test_Db.XML. Each ledger's
' parent and primary group is then looked up over ODBC, and amount text is stripped down to digits
' and dots. The activity-log fields are filled before TCAAT_AddTo_Table(1), and the new sheet is
' added and renamed before the clipboard paste, formatting, column deletion and empty-result
' check, which all act on whatever sheet is active. Most steps sit in their own Try blocks that
' discard errors, so one failed enrichment or formatting step lets the rest continue.
Imports System.IO
Imports System.Xml
Imports System
Imports System.Xml.Serialization
Imports System.IO.File
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports System.Net.Http
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices

Imports Microsoft.Office.Interop

Partial Public Class Frm_PurchaseRegisters
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the whole extract synchronously on the UI thread. The outer Try reports any error that
    ''' escapes the inner handlers with a warning box. Grid rows added before such a failure stay in
    ''' DGV_PurchaseExtract.
    ''' </summary>
    Private Sub Purchase_ExtractNewLogic()

        ' Alerts and screen repaint are switched off for the bulk sheet work below. ScreenUpdating
        ' is set back to True only on the connection and parse error exits.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False

        '------------Add Tally Response XML to Data Table----------
        Try

            ' Only the date parts are compared, so a start and end on the same day pass. This exit
            ' happens before the progress bar starts, so there is nothing to stop.
            If Dtp_StartDate_Ext.Value.Date > Dtp_EndDate_Ext.Value.Date Then
                MessageBox.Show("Check the Start and End Period dates.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            'Call Progressbar
            STartProgressBar()

            Dim tallyResponse As String = Nothing
            ' Reset so that if neither radio button is checked, RequestXML stays Nothing instead
            ' of carrying the previous run's request.
            RequestXML = Nothing

            Try

                If Rb_TallyGateway_Ext.Checked = True Then
                    ' The gateway option sends no SVFROMDATE or SVTODATE, so the date pickers do
                    ' not narrow this request. Only the start-after-end check above applies to it.
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Purchase Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=" & Chr(34) & "Purchase Vouchers" & Chr(34) & " ISMODIFY=" & Chr(34) & "Yes" & Chr(34) & "></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                ElseIf Rb_Custom_Ext.Checked = True Then
                    ' The custom option embeds both pickers as day/month/year with no zero
                    ' padding. For example, day 5 of month 3 becomes "5/3/" followed by the
                    ' four-digit year.
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Purchase Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Dtp_StartDate_Ext.Value.Day & "/" & Dtp_StartDate_Ext.Value.Month & "/" & Dtp_StartDate_Ext.Value.Year & "</SVFROMDATE><SVTODATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Dtp_EndDate_Ext.Value.Day & "/" & Dtp_EndDate_Ext.Value.Month & "/" & Dtp_EndDate_Ext.Value.Year & "</SVTODATE></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=" & Chr(34) & "Purchase Vouchers" & Chr(34) & " ISMODIFY=" & Chr(34) & "Yes" & Chr(34) & "></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                End If

                Try
                    ' gReSecFld keeps the request text so the activity log can record it later as
                    ' ALgReSecFld.
                    gReSecFld = RequestXML 'gReport request is coming as second param for passing to function "Request_Tally" but while getting app log in pass the gReSecFld map with below defined 
                Catch ex As Exception

                End Try

                tallyResponse = Nothing
                ' Any exception thrown while getting the response falls to the catch below. That
                ' catch shows a connection error and leaves the method.
                tallyResponse = Response_TallyRequest()

                Try
                    ' Removes every "?" character from the reply. If the response is Nothing,
                    ' Replace throws, the error is discarded, and the Nothing check further down
                    ' ends the run.
                    tallyResponse = tallyResponse.Replace("?", "") '!added strip "?"
                Catch ex As Exception

                End Try

                Try
                    HttpReplace()
                Catch ex As Exception

                End Try


            Catch ex As Exception
                ' Connection-failure exit: stops the progress bar and turns repaint back on before
                ' the message so that Excel is usable again.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True 'Not wise to disable screen update
                MessageBox.Show("Error in Tally Connection: " & ex.Message & "", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try


            Try
                ' HttpReplace is called again outside the connection block. Its failures are
                ' ignored here as well.
                HttpReplace()
            Catch ex As Exception

            End Try

            ' For a String, VB's "= Nothing" is also True for an empty string, so both a missing
            ' and an empty reply end the run silently after the progress bar is stopped.
            If tallyResponse = Nothing Then
                EndProgressBar()
                Exit Sub
            End If

            '--------- Hide & eliminate '&#
            Try
                Dim str As String = tallyResponse
                ' CR and LF character references and &quot; are removed, not decoded. Line breaks
                ' and double quotes inside names or narrations are therefore lost, not kept as
                ' characters.
                Dim regex As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                ' Works on a copy; if the regex throws, tallyResponse keeps its unfiltered text.
                Dim newstr As String = regex.Replace(str, "")
                tallyResponse = newstr
            Catch ex As Exception

            End Try
            Try
                ' Character 5 is a control character that XML 1.0 does not allow, and
                ' XmlDocument.Load would reject the document. Replacing it with a space keeps the
                ' text parseable and keeps neighbouring words apart.
                tallyResponse = tallyResponse.Replace(Chr(5), " ")
            Catch ex As Exception

            End Try
            '--------- Hide & eliminate '&#


            Try
                '----------------XML Document Load----------------

                Dim xmlDoc4 As XmlDocument
                xmlDoc4 = New XmlDocument()
                Try
                    ' Parses the cleaned text in memory. Nothing is written to disk on this path.
                    xmlDoc4.Load(New StringReader(tallyResponse))
                Catch ex As Exception ' Corrupt XML-File handling
                    ' When the in-memory parse fails, GetNewXMLFile is given the text and the
                    ' document is loaded from test_Db.XML under pfFolderPath. If that load also
                    ' fails, the parse block's handler shows the error and exits. The file is
                    ' deleted near the end of a successful run.
                    GetNewXMLFile(tallyResponse)
                    xmlDoc4.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End Try

                ' Absolute path from the document root. Each VOUCHER found yields at least one
                ' grid row, even when it has no ledger lines.
                Dim xt As XmlNodeList = xmlDoc4.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/TALLYMESSAGE/VOUCHER")

                For Each node As XmlNode In xt
                    ' Header fields are reset for every voucher. SelectSingleNode returns Nothing
                    ' for a missing element, and reading InnerText then throws. Each Try below
                    ' discards that error, so a missing element leaves its field as Nothing.
                    Dim date_tally As String = Nothing
                    Dim VchType_tally As String = Nothing
                    Dim VchNo_tally As String = Nothing
                    Dim date_tally_New As String = Nothing
                    Dim PartyName_tally As String = Nothing
                    Dim PartyGSTIN_tally As String = Nothing
                    Dim GSTRegistrationType_tally As String = Nothing
                    Dim State_tally As String = Nothing
                    Dim PlaceOfSupply_tally As String = Nothing
                    Dim Narration_tally As String = Nothing

                    Try
                        date_tally = node.SelectSingleNode("DATE").InnerText
                    Catch ex As Exception
                    End Try

                    Try
                        VchType_tally = node.SelectSingleNode("VOUCHERTYPENAME").InnerText
                    Catch ex As Exception
                    End Try

                    Try
                        VchNo_tally = node.SelectSingleNode("VOUCHERNUMBER").InnerText
                    Catch ex As Exception
                    End Try

                    Try
                        PartyName_tally = node.SelectSingleNode("PARTYLEDGERNAME").InnerText
                    Catch ex As Exception
                    End Try

                    Try
                        Narration_tally = node.SelectSingleNode("NARRATION").InnerText
                    Catch ex As Exception
                    End Try

                    Try
                        PartyGSTIN_tally = node.SelectSingleNode("PARTYGSTIN").InnerText
                    Catch ex As Exception
                    End Try

                    Try
                        GSTRegistrationType_tally = node.SelectSingleNode("GSTREGISTRATIONTYPE").InnerText
                    Catch ex As Exception
                    End Try

                    Try
                        State_tally = node.SelectSingleNode("STATENAME").InnerText
                    Catch ex As Exception
                    End Try

                    Try
                        PlaceOfSupply_tally = node.SelectSingleNode("PLACEOFSUPPLY").InnerText
                    Catch ex As Exception
                    End Try

                    Try
                        ' DATE is read positionally: characters 0-3 are the year, 4-5 the month
                        ' and 6-7 the day. Text shorter than 8 characters, or a missing DATE,
                        ' leaves date_tally_New as Nothing and the date cell blank.
                        If date_tally IsNot Nothing AndAlso date_tally.Length >= 8 Then
                            'Format date in accordance with Desktop Short Date Format
                            date_tally_New = CStr(CDate(date_tally.Substring(6, 2) & "/" & date_tally.Substring(4, 2) & "/" & date_tally.Substring(0, 4)))
                            ' The cell text is the day part, the month name from getMonthName for
                            ' the month part, and the year, separated by spaces. Day "07" and
                            ' month "03" give "07 " & getMonthName("03") & " " & the year.
                            date_tally_New = date_tally.Substring(6, 2) & " " & getMonthName(date_tally.Substring(4, 2)) & " " & date_tally.Substring(0, 4)
                        End If
                    Catch ex As Exception
                        ' Reached when CDate cannot parse the day/month/year string in the current
                        ' culture. It builds the same spaced text without that check. If this line
                        ' throws, the exception goes to the parse block's handler.
                        date_tally_New = date_tally.Substring(6, 2) & " " & getMonthName(date_tally.Substring(4, 2)) & " " & date_tally.Substring(0, 4)
                    End Try


                    ' The voucher's first row. Column map used throughout: 0 date, 1 ledger, 2
                    ' voucher type, 3 voucher number, 4 negative amount, 5 other amount, 6 party,
                    ' 7 narration, 8 ledger parent, 9 primary group, 10 GSTIN, 11 registration
                    ' type, 12 state, 13 place of supply.
                    DGV_PurchaseExtract.Rows.Add()
                    DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(0).Value = date_tally_New
                    DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(2).Value = VchType_tally
                    DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(3).Value = VchNo_tally
                    DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(6).Value = PartyName_tally
                    DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(7).Value = Narration_tally
                    DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(10).Value = PartyGSTIN_tally
                    DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(11).Value = GSTRegistrationType_tally
                    DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(12).Value = State_tally
                    DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(13).Value = PlaceOfSupply_tally

                    ' intLEDGNODCOUNTER counts ledger lines across all three lists of this
                    ' voucher, not per list. Only the first line found fills the voucher's first
                    ' row, and each later line adds a row that repeats the header fields. For
                    ' example, one LEDGERENTRIES line plus two inventory allocations give three
                    ' rows.
                    Dim SelectedNodesCnt As XmlNodeList = node.SelectNodes("LEDGERENTRIES.LIST")
                    Dim intLEDGNODCOUNTER As Integer = 0

                    For Each lenodeCnt As XmlNode In SelectedNodesCnt

                        If intLEDGNODCOUNTER = 0 Then

                            Dim cLedgerName_tally As String = ""
                            Dim cAmount_tally As String = ""

                            Try
                                ' If LEDGERNAME is missing, both values stay "". If only AMOUNT is
                                ' missing, the name is kept and the amount stays "", so the row is
                                ' written with no amount.
                                cLedgerName_tally = lenodeCnt.SelectSingleNode("LEDGERNAME").InnerText
                                cAmount_tally = lenodeCnt.SelectSingleNode("AMOUNT").InnerText
                            Catch ex As Exception

                            End Try

                            DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(1).Value = cLedgerName_tally

                            ' Any "-" in the amount sends it to column 4 and anything else to
                            ' column 5. An "=" means only the text after the first "=" is kept.
                            ' For example, "-1200.00" goes to column 4 as "1200.00", and "x=-₹
                            ' 250.00" goes there as "250.00".
                            If cAmount_tally.Contains("-") = True Then
                                If cAmount_tally.Contains("=") = True Then
                                    Dim cAmount_tally_New() = cAmount_tally.Split("=")
                                    DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(4).Value = cAmount_tally_New(1).Replace("-₹ ", "")
                                Else
                                    DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(4).Value = cAmount_tally.Replace("-", "")
                                End If

                            Else
                                If cAmount_tally.Contains("=") = True Then
                                    Dim cAmount_tally_New() = cAmount_tally.Split("=")
                                    ' Only " ₹ " with spaces on both sides is removed here. Other
                                    ' symbols, commas and spaces left in the text are stripped
                                    ' later by the digit filter.
                                    DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(5).Value = cAmount_tally_New(1).Replace(" ₹ ", "")
                                Else
                                    DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(5).Value = cAmount_tally
                                End If
                            End If

                        Else

                            ' Every ledger line after the first gets its own row. The voucher
                            ' header values are copied into it so that each row can be filtered
                            ' and read on its own in the sheet.
                            DGV_PurchaseExtract.Rows.Add()
                            DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(0).Value = date_tally_New
                            DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(2).Value = VchType_tally
                            DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(3).Value = VchNo_tally
                            DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(6).Value = PartyName_tally
                            DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(7).Value = Narration_tally
                            DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(10).Value = PartyGSTIN_tally
                            DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(11).Value = GSTRegistrationType_tally
                            DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(12).Value = State_tally
                            DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(13).Value = PlaceOfSupply_tally

                            Dim cLedgerName_tally As String = ""
                            Dim cAmount_tally As String = ""

                            Try
                                cLedgerName_tally = lenodeCnt.SelectSingleNode("LEDGERNAME").InnerText
                                cAmount_tally = lenodeCnt.SelectSingleNode("AMOUNT").InnerText
                            Catch ex As Exception

                            End Try

                            DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(1).Value = cLedgerName_tally

                            ' Same sign and "=" handling as for the first row. Keep these branches
                            ' matching, or one voucher's rows will split amounts between columns 4
                            ' and 5 differently.
                            If cAmount_tally.Contains("-") = True Then
                                If cAmount_tally.Contains("=") = True Then
                                    Dim cAmount_tally_New() = cAmount_tally.Split("=")
                                    DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(4).Value = cAmount_tally_New(1).Replace("-₹ ", "")
                                Else
                                    DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(4).Value = cAmount_tally.Replace("-", "")
                                End If

                            Else
                                If cAmount_tally.Contains("=") = True Then
                                    Dim cAmount_tally_New() = cAmount_tally.Split("=")
                                    DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(5).Value = cAmount_tally_New(1).Replace(" ₹ ", "")
                                Else
                                    DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(5).Value = cAmount_tally
                                End If
                            End If

                        End If

                        intLEDGNODCOUNTER = intLEDGNODCOUNTER + 1
                    Next

                    Try
                        ' Any error in this list is discarded, and processing moves on to the
                        ' inventory allocations of the same voucher. Earlier rows are kept.
                        Dim SelectedNodesCntALL As XmlNodeList = node.SelectNodes("ALLLEDGERENTRIES.LIST")

                        For Each lenodeCnt As XmlNode In SelectedNodesCntALL

                            ' The counter carries on from LEDGERENTRIES, so a voucher that has
                            ' lines in both lists still has only one first row. New rows are added
                            ' only after that first row.
                            If intLEDGNODCOUNTER = 0 Then

                                Dim cLedgerName_tally As String = ""
                                Dim cAmount_tally As String = ""

                                Try
                                    cLedgerName_tally = lenodeCnt.SelectSingleNode("LEDGERNAME").InnerText
                                    cAmount_tally = lenodeCnt.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try

                                DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(1).Value = cLedgerName_tally

                                If cAmount_tally.Contains("-") = True Then
                                    If cAmount_tally.Contains("=") = True Then
                                        Dim cAmount_tally_New() = cAmount_tally.Split("=")
                                        DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(4).Value = cAmount_tally_New(1).Replace("-₹ ", "")
                                    Else
                                        DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(4).Value = cAmount_tally.Replace("-", "")
                                    End If

                                Else
                                    If cAmount_tally.Contains("=") = True Then
                                        Dim cAmount_tally_New() = cAmount_tally.Split("=")
                                        DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(5).Value = cAmount_tally_New(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(5).Value = cAmount_tally
                                    End If
                                End If

                            Else
                                DGV_PurchaseExtract.Rows.Add()
                                DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(0).Value = date_tally_New
                                DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(2).Value = VchType_tally
                                DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(3).Value = VchNo_tally
                                DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(6).Value = PartyName_tally
                                DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(7).Value = Narration_tally
                                DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(10).Value = PartyGSTIN_tally
                                DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(11).Value = GSTRegistrationType_tally
                                DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(12).Value = State_tally
                                DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(13).Value = PlaceOfSupply_tally

                                Dim cLedgerName_tally As String = ""
                                Dim cAmount_tally As String = ""

                                Try
                                    cLedgerName_tally = lenodeCnt.SelectSingleNode("LEDGERNAME").InnerText
                                    cAmount_tally = lenodeCnt.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try

                                DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(1).Value = cLedgerName_tally

                                If cAmount_tally.Contains("-") = True Then
                                    If cAmount_tally.Contains("=") = True Then
                                        Dim cAmount_tally_New() = cAmount_tally.Split("=")
                                        DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(4).Value = cAmount_tally_New(1).Replace("-₹ ", "")
                                    Else
                                        DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(4).Value = cAmount_tally.Replace("-", "")
                                    End If

                                Else
                                    If cAmount_tally.Contains("=") = True Then
                                        Dim cAmount_tally_New() = cAmount_tally.Split("=")
                                        DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(5).Value = cAmount_tally_New(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(5).Value = cAmount_tally
                                    End If
                                End If

                            End If

                            intLEDGNODCOUNTER = intLEDGNODCOUNTER + 1
                        Next
                    Catch ex As Exception

                    End Try

                    ' Relative path that gathers the ACCOUNTINGALLOCATIONS.LIST children of every
                    ' ALLINVENTORYENTRIES.LIST of this voucher, in document order, into one list.
                    Dim SelectedNodes4 As XmlNodeList = node.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")

                    For Each vchnode4 As XmlNode In SelectedNodes4

                        ' This branch is taken only when neither earlier list had a line, so the
                        ' first allocation fills the row added for the voucher header.
                        If intLEDGNODCOUNTER = 0 Then

                            Dim cLedgerName_tally4 As String = ""
                            Dim cAmount_tally4 As String = ""

                            Try
                                cLedgerName_tally4 = vchnode4.SelectSingleNode("LEDGERNAME").InnerText
                                cAmount_tally4 = vchnode4.SelectSingleNode("AMOUNT").InnerText
                            Catch ex As Exception

                            End Try

                            DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(1).Value = cLedgerName_tally4

                            If cAmount_tally4.Contains("-") = True Then
                                If cAmount_tally4.Contains("=") = True Then
                                    Dim cAmount_tally_New() = cAmount_tally4.Split("=")
                                    DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(4).Value = cAmount_tally_New(1).Replace("-₹ ", "")
                                Else
                                    DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(4).Value = cAmount_tally4.Replace("-", "")
                                End If

                            Else
                                If cAmount_tally4.Contains("=") = True Then
                                    Dim cAmount_tally_New() = cAmount_tally4.Split("=")
                                    DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(5).Value = cAmount_tally_New(1).Replace(" ₹ ", "")
                                Else
                                    DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(5).Value = cAmount_tally4
                                End If
                            End If

                        Else
                            ' Later allocations each add a row with the repeated header fields.
                            ' This gives the same one-row-per-ledger-line layout as the two lists
                            ' above.
                            DGV_PurchaseExtract.Rows.Add()
                            DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(0).Value = date_tally_New
                            DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(2).Value = VchType_tally
                            DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(3).Value = VchNo_tally
                            DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(6).Value = PartyName_tally
                            DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(7).Value = Narration_tally
                            DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(10).Value = PartyGSTIN_tally
                            DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(11).Value = GSTRegistrationType_tally
                            DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(12).Value = State_tally
                            DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(13).Value = PlaceOfSupply_tally

                            Dim cLedgerName_tally4 As String = ""
                            Dim cAmount_tally4 As String = ""

                            Try
                                cLedgerName_tally4 = vchnode4.SelectSingleNode("LEDGERNAME").InnerText
                                cAmount_tally4 = vchnode4.SelectSingleNode("AMOUNT").InnerText
                            Catch ex As Exception

                            End Try

                            DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(1).Value = cLedgerName_tally4

                            If cAmount_tally4.Contains("-") = True Then
                                If cAmount_tally4.Contains("=") = True Then
                                    Dim cAmount_tally_New() = cAmount_tally4.Split("=")
                                    DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(4).Value = cAmount_tally_New(1).Replace("-₹ ", "")
                                Else
                                    DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(4).Value = cAmount_tally4.Replace("-", "")
                                End If

                            Else
                                If cAmount_tally4.Contains("=") = True Then
                                    Dim cAmount_tally_New() = cAmount_tally4.Split("=")
                                    DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(5).Value = cAmount_tally_New(1).Replace(" ₹ ", "")
                                Else
                                    DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(5).Value = cAmount_tally4
                                End If
                            End If

                        End If

                        intLEDGNODCOUNTER = intLEDGNODCOUNTER + 1
                    Next

                Next

            Catch ex As Exception
                ' Parse-failure exit: stops the progress bar and shows the message, so no sheet is
                ' created. Rows already added to the grid remain.
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Globals.ThisAddIn.Application.ScreenUpdating = True 'Not wise to disable screen update
                Exit Sub
            End Try

            'Add & update ledger parent and Primary GST from Odbc connection to datagridview

            Try

                ' If the connection cannot be built or opened, the whole lookup is skipped by the
                ' discarding catch, and columns 8 and 9 stay empty.
                Dim SQLConnectTally As New Odbc.OdbcConnection
                Dim dTdLTable As New DataTable

                Try
                    'Windows 11 Support
                    If IntPtr.Size = 4 Then
                        SQLConnectTally = New Odbc.OdbcConnection("DSN=" & "TallyODBC_" & "9000" & ";" & "PORT=" & "9000" & ";" & "DRIVER=" & "Tally ODBC Driver" & ";" & "SERVER=" & "{(local)}")
                    ElseIf IntPtr.Size = 8 Then
                        SQLConnectTally = New Odbc.OdbcConnection("DSN=" & "TallyODBC64_" & "9000" & ";" & "PORT=" & "9000" & ";" & "DRIVER=" & "Tally ODBC Driver" & ";" & "SERVER=" & "{(local)}")
                    End If
                Catch ex As Exception
                End Try

                Dim query As String = ""
                ' Returns every ledger's name, parent and primary group. Ordinal 0 is the name, 1
                ' the parent and 2 the primary group, as read by the matching loop below.
                query = "Select $Name,$Parent,$_PrimaryGroup from ListofAllLedgers"
                SQLConnectTally.Open()

                Try
                    Dim da As New Odbc.OdbcDataAdapter(query, SQLConnectTally)
                    da.Fill(dTdLTable)
                Finally
                    ' Finally closes the connection even when Fill throws. The exception still
                    ' reaches the lookup's catch, which skips the matching.
                    SQLConnectTally.Close()
                End Try
                ' Each ledger is compared case-insensitively with column 1 of every grid row, so
                ' the work grows as ledgers times rows. Every row with that ledger name gets the
                ' values. If the table lists a name twice, the later ledger's values stay.
                For Each edrNew As DataRow In dTdLTable.Rows
                    For I As Integer = 0 To DGV_PurchaseExtract.RowCount - 1
                        If LCase(edrNew(0)) = LCase(DGV_PurchaseExtract.Rows(I).Cells(1).Value) Then
                            DGV_PurchaseExtract.Rows(I).Cells(8).Value = edrNew(1)
                            DGV_PurchaseExtract.Rows(I).Cells(9).Value = edrNew(2)
                        End If
                    Next
                Next
            Catch ex As Exception
            End Try

            'For amount column replace "-" and alphabets by blank
            Try
                ' Cleans both amount columns to plain numbers. The scan runs over a snapshot (str)
                ' while CreditAmt or DebitAmt is changed, so removing characters does not disturb
                ' the loop. Each non-digit, non-dot character removes all of its occurrences at
                ' once. For example, "₹ 1,250.50" becomes "1250.50".
                For i = 0 To DGV_PurchaseExtract.Rows.Count - 1
                    'skipping null value
                    If DGV_PurchaseExtract.Rows(i).Cells(4).Value IsNot Nothing Then
                        'replacing minus from the amount value
                        DGV_PurchaseExtract.Rows(i).Cells(4).Value = DGV_PurchaseExtract.Rows(i).Cells(4).Value.ToString.Replace("-", "")
                        'holding the value
                        Dim CreditAmt As String = DGV_PurchaseExtract.Rows(i).Cells(4).Value
                        'skipping null empty value
                        If CreditAmt IsNot Nothing Then
                            ' An empty amount is written back as "", so rows without a negative
                            ' amount keep a blank column 4.
                            If CreditAmt <> "" Then
                                'replacing alphabets from the amount value
                                Dim str As String = CreditAmt
                                For Each c As Char In str
                                    Select Case c
                                        Case "."c
                                        Case "0"c
                                        Case "1"c
                                        Case "2"c
                                        Case "3"c
                                        Case "4"c
                                        Case "5"c
                                        Case "6"c
                                        Case "7"c
                                        Case "8"c
                                        Case "9"c
                                        Case Else
                                            CreditAmt = CreditAmt.Replace(c, String.Empty)
                                    End Select
                                Next
                            End If
                        End If
                        'storing the value in cell
                        DGV_PurchaseExtract.Rows(i).Cells(4).Value = CreditAmt
                    End If
                    'skipping null value
                    If DGV_PurchaseExtract.Rows(i).Cells(5).Value IsNot Nothing Then
                        'holding the value
                        Dim DebitAmt As String = DGV_PurchaseExtract.Rows(i).Cells(5).Value
                        'skipping null empty value
                        If DebitAmt IsNot Nothing Then
                            ' Column 5 gets no "-" pass first: only amounts without a "-" were put
                            ' here. Any "-" that does appear is still removed by the filter
                            ' because it is not a digit or a dot.
                            If DebitAmt <> "" Then
                                'replacing alphabets from the amount value
                                Dim str As String = DebitAmt
                                For Each c As Char In str
                                    Select Case c
                                        Case "."c
                                        Case "0"c
                                        Case "1"c
                                        Case "2"c
                                        Case "3"c
                                        Case "4"c
                                        Case "5"c
                                        Case "6"c
                                        Case "7"c
                                        Case "8"c
                                        Case "9"c
                                        Case Else
                                            DebitAmt = DebitAmt.Replace(c, String.Empty)
                                    End Select
                                Next
                            End If
                        End If
                        'storing the value in cell
                        DGV_PurchaseExtract.Rows(i).Cells(5).Value = DebitAmt
                    End If
                Next
            Catch ex As Exception
            End Try

            ' Right-aligns the amount columns in the form's grid. Sheet alignment is set
            ' separately after the paste.
            DGV_PurchaseExtract.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_PurchaseExtract.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            ' Fills the shared activity-log fields that TCAAT_AddTo_Table(1) reads. Each workbook
            ' lookup is guarded so a missing active workbook or sheet does not stop the log entry.
            ' A failure in logging does not stop the export.
            GFName = "PurchaseRegister_Extract"
            Try
                Try
                    GetCompanyName() 'Function for getting company name which is added at usage log with report extraction
                Catch ex As Exception
                End Try
                ALgReActualFuncName = GFName 'All Reports 'Import summary - Xl Params
                ALgReFirstFld = GlobalVariable1.gReFirstFld 'All Reports 'Start & end Date with coma separated Dates format - Xl Params
                ALgReSecFld = gReSecFld 'Request XML - Xl Params
                Try
                    ActivityLogWrkBkName = Globals.ThisAddIn.Application.ActiveWorkbook.Name 'Get current workbook name - ActivityWrkBkName
                Catch ex As Exception
                End Try
                Try
                    ActivityLogWrkShtName = Globals.ThisAddIn.Application.ActiveSheet.Name 'Get current worksheet name - ActivityWrkShtName
                Catch ex As Exception
                End Try
                Try
                    ActivityLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName 'Get current FilePath - ActivityLogFilePath
                Catch ex As Exception
                End Try

                ALgReintFld = "Purchase - Extract" 'Reports Function 'Sheet Name where key in with reports Function - Xl Params

                TCAAT_AddTo_Table(1)
            Catch ex As Exception
            End Try

            ' Both branches add a sheet after the active one. Excel makes the added sheet active,
            ' so the rename and every later ActiveSheet call act on it. With an empty grid only
            ' the sheet is created, and the empty-result check at the end writes the message.
            If DGV_PurchaseExtract.RowCount = 0 Then
                Dim newSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(System.Reflection.Missing.Value, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim shtName As String = "PurchaseReg_Vouchers"
                Try
                    Dim sheetSerialNumber As String = ListOfSheetNames(shtName)
                    ' The sheet name is "Vch_" followed by the text that ListOfSheetNames returns
                    ' for "PurchaseReg_Vouchers". If that call or the rename fails, the sheet
                    ' keeps Excel's default name.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Vch_" & sheetSerialNumber
                Catch ex As Exception

                End Try

            Else

                Dim newSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(System.Reflection.Missing.Value, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                Dim shtName As String = "PurchaseReg_Vouchers"

                Try
                    Dim sheetSerialNumber As String = ListOfSheetNames(shtName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Vch_" & sheetSerialNumber
                Catch ex As Exception

                End Try

                ' Stores the new sheet's name in the shared Deleted_ShtName for use elsewhere.
                Deleted_ShtName = Globals.ThisAddIn.Application.ActiveSheet.Name()

                'Add column headers to the top of report sheet
                Try
                    Delimiters()
                Catch ex As Exception

                End Try

                ' Row 1 takes the grid's header texts in column order. The column deletion further
                ' down matches these exact header texts.
                For I As Integer = 0 To DGV_PurchaseExtract.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, (I + 1)) = DGV_PurchaseExtract.Columns(I).HeaderText.ToString
                Next

                Dim rngEntrD As Object = Globals.ThisAddIn.Application.ActiveSheet
                rngEntrD.Range("A1", System.Reflection.Missing.Value).EntireRow.Font.Bold = True

                ' Copying without header text puts only the data rows on the clipboard,
                ' tab-separated, so the paste lands below the headers already written to row 1.
                DGV_PurchaseExtract.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_PurchaseExtract.SelectAll()

                Dim result As String = TryCast(DGV_PurchaseExtract.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(result, TextDataFormat.UnicodeText)
                ' The target range spans every grid column and RowCount rows starting at row 2.
                ' For 14 columns and 50 rows it is "A2:" & ConvertToLetter(14) & "51".
                rngEntrD.Range("A2:" + ConvertToLetter(DGV_PurchaseExtract.ColumnCount) + CStr(DGV_PurchaseExtract.RowCount + 1), System.Reflection.Missing.Value).Select()
                rngEntrD.Paste()
                ' The system clipboard is replaced by the grid text for the paste and then
                ' emptied, so whatever the user had copied before is gone.
                Clipboard.Clear()
                releaseObject1(rngEntrD)

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                ' Selecting row 2 before setting FreezePanes freezes the panes above it, which
                ' keeps the header row in view.
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).entirerow.font.bold = True

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                'For Bug 13011
                Dim x As Object
                ' Runs after AutoFit. Any column wider than 80 is capped at 80 and wrapped so that
                ' long text grows downward instead of sideways. The loop covers every used column,
                ' and each is selected because the width is read through Selection.
                For x = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, x + 1).entirecolumn.select
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, x + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, x + 1).select
                Next


                Try
                    ' Columns E and F hold the grid's amount columns 4 and 5 and get the
                    ' workbook's built-in "Comma" style. A missing style only skips the
                    ' formatting.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").EntireColumn.Select
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception
                End Try
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("F:F").EntireColumn.Select
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception
                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                Try
                    ' Right-aligns columns A, D, E and F. This runs after the earlier left
                    ' alignment of column A, so column A ends up right-aligned.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 1).select
                Catch ex As Exception
                End Try

            End If

            ' Runs for both the empty and the filled sheet.
            FreezeHeaderRow()

            EndProgressBar()

            ' Deletes the party, narration, GST and place columns from the sheet after the paste,
            ' so these fields show only in the grid. Columns 15 down to 1 are scanned right to
            ' left, so a deletion shifts only columns that have already been checked. Only the
            ' first 15 columns are looked at.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Select
                Dim i As Integer
                Globals.ThisAddIn.Application.ScreenUpdating = False 'Screen Update false
                For i = 15 To 1 Step -1
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "Narration" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select
                        Globals.ThisAddIn.Application.Selection.Delete()
                    End If
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "PartyName" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select
                        Globals.ThisAddIn.Application.Selection.Delete()
                    End If
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "PartyGSTIN" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select
                        Globals.ThisAddIn.Application.Selection.Delete()
                    End If
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "GST_Registration_Type" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select
                        Globals.ThisAddIn.Application.Selection.Delete()
                    End If
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "State" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select
                        Globals.ThisAddIn.Application.Selection.Delete()
                    End If
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "Place_of_Supply" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select
                        Globals.ThisAddIn.Application.Selection.Delete()
                    End If
                Next
            Catch ex As Exception
            End Try

            Globals.ThisAddIn.Application.Cells(1, 1).select

            Try
                ' Removes the temporary file that the fallback parse may have written, so a later
                ' run cannot load a stale copy.
                If IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") = True Then ' check the file is exist or not
                    IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try

            Try
                ' AutoFilter with no arguments turns filtering on or off for the region around A1;
                ' on the freshly added sheet it turns it on.
                Globals.ThisAddIn.Application.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception
            End Try

            Try
                ' Both calls share one Try, so if the first throws, the second is skipped.
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception

            End Try

            Try
                'Checking that Data has extracted or not before displaying No Records Found
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                End If
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

        Catch ex As Exception
            ' Last-resort handler for errors not caught by the inner blocks. It stops the progress
            ' bar and reports the message.
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try

    End Sub


End Class
