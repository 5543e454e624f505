' Pulls sales vouchers from Tally as XML, flattens them into DGV_SalesExtract with one grid row
' per ledger line, and copies the grid onto a new worksheet in the active Excel workbook. The
' steps run in a fixed order: check the period, send the request through
' GlobalVariable1.Response_TallyRequest, clean and parse the reply, fill the grid, add each
' ledger's parent and primary group over ODBC, normalise the two amount columns, write an
' activity-log entry, then build and format the sheet. The grid is the only hand-off between
' parsing and export, so anything not placed in a cell never reaches the sheet. Form fields
' (gReSecFld, GFName, Deleted_ShtName) and GlobalVariable1 state carry values to the logging and
' sheet-naming helpers.
Imports System.Data.SqlClient
Imports System.Xml
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Data.Odbc

Partial Public Class Frm_SalesRegType2
    Inherits System.Windows.Forms.Form

    Private Sub Sales_ExtractNewLogic()
        Try
            ' Only a start date later than the end date is rejected; equal dates pass. This exit
            ' happens before the progress bar starts, so it needs no EndProgressBar call.
            If (Dtp_StartDate_Ext.Value.Date > Dtp_EndDate_Ext.Value.Date) Then
                MessageBox.Show("Check the Start and End Period Dates.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information) : Exit Sub
            End If

            ' From here on, every exit path calls EndProgressBar so the bar is not left open.
            Call GlobalVariable1.STartProgressBar()

            Dim StrResonse As String = Nothing

            'XML
            GlobalVariable1.RequestXML = Nothing
            Try

                ' The gateway option sends no SVFROMDATE or SVTODATE, so the request itself sets
                ' no period. The custom option adds both from the two pickers.
                If Rb_TallyGateway_Ext.Checked Then
                    GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Sales Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Sales Vouchers"" ISMODIFY=""Yes""></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                ElseIf Rb_Custom_Ext.Checked Then
                    ' Day, month and year are joined with "/" without zero padding, so day 5 of
                    ' month 4 is sent as "5/4/" followed by the year.
                    GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Sales Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=""Date"">" & Dtp_StartDate_Ext.Value.Day & "/" & Dtp_StartDate_Ext.Value.Month & "/" & Dtp_StartDate_Ext.Value.Year & "</SVFROMDATE><SVTODATE TYPE=""Date"">" & Dtp_EndDate_Ext.Value.Day & "/" & Dtp_EndDate_Ext.Value.Month & "/" & Dtp_EndDate_Ext.Value.Year & "</SVTODATE></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Sales Vouchers"" ISMODIFY=""Yes""></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                End If
                ' The request text is kept in gReSecFld so the activity-log block near the end can
                ' record what was asked for.
                Try : gReSecFld = GlobalVariable1.RequestXML : Catch ex As Exception : End Try
                StrResonse = Nothing
                StrResonse = GlobalVariable1.Response_TallyRequest()
                ' If the call returned Nothing, Replace throws; the empty Catch leaves StrResonse
                ' as Nothing so the check below can end the run.
                Try : StrResonse = StrResonse.Replace("?", "") : Catch ex As Exception : End Try
                Try : GlobalVariable1.HttpReplace() : Catch ex As Exception : End Try
            Catch ex As Exception
                ' Screen updating is turned back on here because this path leaves the method
                ' early.
                GlobalVariable1.EndProgressBar() : Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Try : GlobalVariable1.HttpReplace() : Catch ex As Exception : End Try

            ' In VB a string compared with Nothing is also equal when it is "", so an empty reply
            ' ends the run here as well as a missing one.
            If StrResonse = Nothing Then
                GlobalVariable1.EndProgressBar()
                Exit Sub
            End If
            Try
                Dim result = StrResonse
                ' Removes encoded CR, LF and CRLF pairs and &quot; entities before parsing. This
                ' keeps each text value on one line, so the tab-separated text pasted into the
                ' sheet later does not split a grid row across sheet rows.
                Dim rgx As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim subst = ""
                Dim rplcd As String = rgx.Replace(result, subst)
                StrResonse = rplcd
            Catch ex As Exception
            End Try
            Try
                Dim XML_Doc As New XmlDocument()
                Try
                    ' First tries to parse the cleaned reply directly from memory.
                    XML_Doc.Load(New StringReader(StrResonse))
                Catch ex As Exception
                    ' If that parse fails, the reply is passed to GetNewXMLFile and the document
                    ' is then loaded from test_Db.XML in the T_CAAT folder. That file is deleted
                    ' near the end of the run whichever path was taken.
                    GetNewXMLFile(StrResonse)
                    XML_Doc.Load(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\" & "test_Db.XML")
                End Try

                ' The path is absolute, so only VOUCHER elements directly under
                ' ENVELOPE/BODY/DATA/TALLYMESSAGE are read. If there are none, the loop does
                ' nothing and the grid stays empty.
                Dim RootNode As XmlNodeList = XML_Doc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/TALLYMESSAGE/VOUCHER")
                ' Each voucher writes its header fields to one new row. Every ledger line after
                ' the first adds another row that repeats those header fields.
                For Each dNode As XmlNode In RootNode
                    Dim SalesDate As String = Nothing
                    Dim SalVouType As String = Nothing
                    Dim SalVouNo As String = Nothing
                    Dim SalPartyLledger As String = Nothing
                    Dim SalNarration As String = Nothing
                    Dim String1 As String = Nothing
                    Dim String8 As String = Nothing
                    Dim String9 As String = Nothing
                    Dim String10 As String = Nothing

                    ' Each field read has its own Try, because SelectSingleNode returns Nothing
                    ' for a missing child and InnerText then throws. A missing field stays
                    ' Nothing, and the other fields are still read.
                    Try : SalesDate = dNode.SelectSingleNode("DATE").InnerText : Catch ex As Exception : End Try
                    Try : SalVouType = dNode.SelectSingleNode("VOUCHERTYPENAME").InnerText : Catch ex As Exception : End Try
                    Try : SalVouNo = dNode.SelectSingleNode("VOUCHERNUMBER").InnerText : Catch ex As Exception : End Try
                    Try : SalPartyLledger = dNode.SelectSingleNode("PARTYLEDGERNAME").InnerText : Catch ex As Exception : End Try
                    Try : SalNarration = dNode.SelectSingleNode("NARRATION").InnerText : Catch ex As Exception : End Try
                    Try : String1 = dNode.SelectSingleNode("PARTYGSTIN").InnerText : Catch ex As Exception : End Try
                    Try : String8 = dNode.SelectSingleNode("GSTREGISTRATIONTYPE").InnerText : Catch ex As Exception : End Try
                    Try : String9 = dNode.SelectSingleNode("STATENAME").InnerText : Catch ex As Exception : End Try
                    Try : String10 = dNode.SelectSingleNode("PLACEOFSUPPLY").InnerText : Catch ex As Exception : End Try
                    Dim DtSD1 As String = Nothing
                    Try
                        ' DATE is expected as an eight-character YYYYMMDD value. For example,
                        ' "YYYYMMDD" becomes "DD", then getMonthName("MM"), then "YYYY", joined
                        ' with single spaces. Values shorter than 8 characters leave DtSD1 as
                        ' Nothing.
                        If SalesDate IsNot Nothing AndAlso SalesDate.Length >= 8 Then
                            ' CDate is only a validity check. If the digits do not form a date, it
                            ' throws and the Catch builds the same text. Either way the line below
                            ' replaces its result.
                            DtSD1 = CDate(SalesDate.Substring(6, 2) & "/" & SalesDate.Substring(4, 2) & "/" & SalesDate.Substring(0, 4))

                            DtSD1 = SalesDate.Substring(6, 2) & " " & getMonthName(SalesDate.Substring(4, 2)) & " " & SalesDate.Substring(0, 4)
                        End If
                    Catch ex As Exception
                        DtSD1 = SalesDate.Substring(6, 2) & " " & getMonthName(SalesDate.Substring(4, 2)) & " " & SalesDate.Substring(0, 4)
                    End Try
                    ' This row is the voucher's first row. The first ledger line found in any of
                    ' the three lists below fills its ledger and amount cells. If a voucher has no
                    ' ledger lines at all, the row keeps only the header fields.
                    DGV_SalesExtract.Rows.Add()
                    ' The grid cells map as follows: 0 date, 1 ledger name, 2 voucher type, 3
                    ' voucher number, 4 minus amounts, 5 other amounts, 6 party ledger, 7
                    ' narration, 10 to 13 the GST and state fields. Cells 8 and 9 are filled later
                    ' from ODBC.
                    DGV_SalesExtract.Rows(DGV_SalesExtract.RowCount - 1).Cells(0).Value = DtSD1 'Salesdate
                    DGV_SalesExtract.Rows(DGV_SalesExtract.RowCount - 1).Cells(2).Value = SalVouType 'VoucherType
                    DGV_SalesExtract.Rows(DGV_SalesExtract.RowCount - 1).Cells(3).Value = SalVouNo 'No
                    DGV_SalesExtract.Rows(DGV_SalesExtract.RowCount - 1).Cells(6).Value = SalPartyLledger 'PartyLedger
                    DGV_SalesExtract.Rows(DGV_SalesExtract.RowCount - 1).Cells(7).Value = SalNarration 'Narration
                    DGV_SalesExtract.Rows(DGV_SalesExtract.RowCount - 1).Cells(10).Value = String1 'PartyGstinNo
                    DGV_SalesExtract.Rows(DGV_SalesExtract.RowCount - 1).Cells(11).Value = String8 'GSTRegType
                    DGV_SalesExtract.Rows(DGV_SalesExtract.RowCount - 1).Cells(12).Value = String9 'State
                    DGV_SalesExtract.Rows(DGV_SalesExtract.RowCount - 1).Cells(13).Value = String10 'POS


                    Dim nodes As XmlNodeList = dNode.SelectNodes("LEDGERENTRIES.LIST")
                    ' EntryIndex counts ledger lines across all three lists for this voucher. It
                    ' is not reset between the lists, so only the very first line shares the
                    ' voucher row, and every later line, in whichever list it sits, gets a new
                    ' row.
                    Dim EntryIndex As Integer = 0
                    For Each node1 As XmlNode In nodes
                        If EntryIndex = 0 Then
                            Dim String2 As String = ""
                            Dim String3 As String = ""
                            ' If LEDGERNAME is missing, both values stay "". If only AMOUNT is
                            ' missing, the name is kept and the amount stays "", which lands in
                            ' cell 5 as an empty value.
                            Try
                                String2 = node1.SelectSingleNode("LEDGERNAME").InnerText
                                String3 = node1.SelectSingleNode("AMOUNT").InnerText 'Amt/Debit/Credit
                            Catch ex As Exception
                            End Try
                            DGV_SalesExtract.Rows(DGV_SalesExtract.RowCount - 1).Cells(1).Value = String2 'Particulars-LedgerName

                            ' An amount with a minus sign anywhere goes to cell 4 with the sign
                            ' removed, and any other amount goes to cell 5. For example,
                            ' "-1500.00" becomes "1500.00" in cell 4, and "2000.00" stays
                            ' "2000.00" in cell 5.
                            If String3.Contains("-") Then
                                ' An amount holding "=" keeps only the text after the first "=".
                                ' For example, "X = -₹ 80.00" splits to " -₹ 80.00", which becomes
                                ' " 80.00" once "-₹ " is removed. The leading space is stripped by
                                ' the digit filter further down.
                                If String3.Contains("=") Then
                                    Dim String4() As String = String3.Split("=")
                                    DGV_SalesExtract.Rows(DGV_SalesExtract.RowCount - 1).Cells(4).Value = String4(1).Replace("-₹ ", "")
                                Else
                                    DGV_SalesExtract.Rows(DGV_SalesExtract.RowCount - 1).Cells(4).Value = String3.Replace("-", "")
                                End If
                            Else
                                If String3.Contains("=") Then
                                    Dim String4() As String = String3.Split("=")
                                    ' For a positive amount with "=", " ₹ " including both spaces
                                    ' is removed. For example, "X = ₹ 80.00" leaves "80.00".
                                    DGV_SalesExtract.Rows(DGV_SalesExtract.RowCount - 1).Cells(5).Value = String4(1).Replace(" ₹ ", "")
                                Else
                                    DGV_SalesExtract.Rows(DGV_SalesExtract.RowCount - 1).Cells(5).Value = String3
                                End If
                            End If
                        Else
                            ' This adds a row for a second or later ledger line and copies the
                            ' voucher header values into it, so every row can be filtered on its
                            ' own in the sheet.
                            DGV_SalesExtract.Rows.Add()
                            DGV_SalesExtract.Rows(DGV_SalesExtract.RowCount - 1).Cells(0).Value = DtSD1 'Salesdate
                            DGV_SalesExtract.Rows(DGV_SalesExtract.RowCount - 1).Cells(2).Value = SalVouType 'VoucherType
                            DGV_SalesExtract.Rows(DGV_SalesExtract.RowCount - 1).Cells(3).Value = SalVouNo 'No
                            DGV_SalesExtract.Rows(DGV_SalesExtract.RowCount - 1).Cells(6).Value = SalPartyLledger 'PartyLedger
                            DGV_SalesExtract.Rows(DGV_SalesExtract.RowCount - 1).Cells(7).Value = SalNarration 'Narration
                            DGV_SalesExtract.Rows(DGV_SalesExtract.RowCount - 1).Cells(10).Value = String1 'PartyGstinNo
                            DGV_SalesExtract.Rows(DGV_SalesExtract.RowCount - 1).Cells(11).Value = String8 'GSTRegType
                            DGV_SalesExtract.Rows(DGV_SalesExtract.RowCount - 1).Cells(12).Value = String9 'State
                            DGV_SalesExtract.Rows(DGV_SalesExtract.RowCount - 1).Cells(13).Value = String10 'POS

                            Dim String2 As String = ""
                            Dim String3 As String = ""
                            Try
                                String2 = node1.SelectSingleNode("LEDGERNAME").InnerText
                                String3 = node1.SelectSingleNode("AMOUNT").InnerText 'Amt/Debit/Credit
                            Catch ex As Exception
                            End Try
                            DGV_SalesExtract.Rows(DGV_SalesExtract.RowCount - 1).Cells(1).Value = String2 'Particulars-LedgerName
                            If String3.Contains("-") Then
                                If String3.Contains("=") Then
                                    Dim String4() As String = String3.Split("=")
                                    DGV_SalesExtract.Rows(DGV_SalesExtract.RowCount - 1).Cells(4).Value = String4(1).Replace("-₹ ", "")
                                Else
                                    DGV_SalesExtract.Rows(DGV_SalesExtract.RowCount - 1).Cells(4).Value = String3.Replace("-", "")
                                End If
                            Else
                                If String3.Contains("=") Then
                                    Dim String4() As String = String3.Split("=")
                                    DGV_SalesExtract.Rows(DGV_SalesExtract.RowCount - 1).Cells(5).Value = String4(1).Replace(" ₹ ", "")
                                Else
                                    DGV_SalesExtract.Rows(DGV_SalesExtract.RowCount - 1).Cells(5).Value = String3
                                End If
                            End If
                        End If
                        EntryIndex = EntryIndex + 1
                    Next

                    Try
                        ' An error in this list stops only this list for the current voucher. The
                        ' inventory allocations below and the following vouchers are still read.
                        Dim nodes2 As XmlNodeList = dNode.SelectNodes("ALLLEDGERENTRIES.LIST")
                        For Each node2 As XmlNode In nodes2
                            ' This branch is only taken when the voucher had no LEDGERENTRIES.LIST
                            ' lines. The first line here then fills the voucher's existing row.
                            If EntryIndex = 0 Then
                                Dim String5 As String = ""
                                Dim String6 As String = ""
                                Try
                                    String5 = node2.SelectSingleNode("LEDGERNAME").InnerText
                                    String6 = node2.SelectSingleNode("AMOUNT").InnerText 'Amt/Debit/Credit
                                Catch ex As Exception
                                End Try
                                DGV_SalesExtract.Rows(DGV_SalesExtract.RowCount - 1).Cells(1).Value = String5 'Particulars-LedgerName
                                If String6.Contains("-") Then
                                    If String6.Contains("=") Then
                                        Dim String4() As String = String6.Split("=")
                                        DGV_SalesExtract.Rows(DGV_SalesExtract.RowCount - 1).Cells(4).Value = String4(1).Replace("-₹ ", "")
                                    Else
                                        DGV_SalesExtract.Rows(DGV_SalesExtract.RowCount - 1).Cells(4).Value = String6.Replace("-", "")
                                    End If
                                Else
                                    If String6.Contains("=") Then
                                        Dim String4() As String = String6.Split("=")
                                        DGV_SalesExtract.Rows(DGV_SalesExtract.RowCount - 1).Cells(5).Value = String4(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_SalesExtract.Rows(DGV_SalesExtract.RowCount - 1).Cells(5).Value = String6
                                    End If
                                End If
                            Else
                                DGV_SalesExtract.Rows.Add()
                                DGV_SalesExtract.Rows(DGV_SalesExtract.RowCount - 1).Cells(0).Value = DtSD1 'Salesdate
                                DGV_SalesExtract.Rows(DGV_SalesExtract.RowCount - 1).Cells(2).Value = SalVouType 'VoucherType
                                DGV_SalesExtract.Rows(DGV_SalesExtract.RowCount - 1).Cells(3).Value = SalVouNo 'No
                                DGV_SalesExtract.Rows(DGV_SalesExtract.RowCount - 1).Cells(6).Value = SalPartyLledger 'PartyLedger
                                DGV_SalesExtract.Rows(DGV_SalesExtract.RowCount - 1).Cells(7).Value = SalNarration 'Narration
                                DGV_SalesExtract.Rows(DGV_SalesExtract.RowCount - 1).Cells(10).Value = String1 'PartyGstinNo
                                DGV_SalesExtract.Rows(DGV_SalesExtract.RowCount - 1).Cells(11).Value = String8 'GSTRegType
                                DGV_SalesExtract.Rows(DGV_SalesExtract.RowCount - 1).Cells(12).Value = String9 'State
                                DGV_SalesExtract.Rows(DGV_SalesExtract.RowCount - 1).Cells(13).Value = String10 'POS

                                Dim String5 As String = ""
                                Dim String6 As String = ""
                                Try
                                    String5 = node2.SelectSingleNode("LEDGERNAME").InnerText
                                    String6 = node2.SelectSingleNode("AMOUNT").InnerText 'Amt/Debit/Credit
                                Catch ex As Exception
                                End Try
                                DGV_SalesExtract.Rows(DGV_SalesExtract.RowCount - 1).Cells(1).Value = String5 'Particulars-LedgerName
                                If String6.Contains("-") Then
                                    If String6.Contains("=") Then
                                        Dim String4() As String = String6.Split("=")
                                        DGV_SalesExtract.Rows(DGV_SalesExtract.RowCount - 1).Cells(4).Value = String4(1).Replace("-₹ ", "")
                                    Else
                                        DGV_SalesExtract.Rows(DGV_SalesExtract.RowCount - 1).Cells(4).Value = String6.Replace("-", "")
                                    End If
                                Else
                                    If String6.Contains("=") Then
                                        Dim String4() As String = String6.Split("=")
                                        DGV_SalesExtract.Rows(DGV_SalesExtract.RowCount - 1).Cells(5).Value = String4(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_SalesExtract.Rows(DGV_SalesExtract.RowCount - 1).Cells(5).Value = String6
                                    End If
                                End If
                            End If
                            EntryIndex = EntryIndex + 1
                        Next
                    Catch ex As Exception
                    End Try

                    Try
                        ' This reads the accounting allocations nested inside each inventory
                        ' entry. They use the same name and amount handling, and the same
                        ' EntryIndex rule decides whether they share the voucher row.
                        Dim nodes3 As XmlNodeList = dNode.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                        For Each node3 As XmlNode In nodes3
                            If EntryIndex = 0 Then
                                Dim String7 As String = ""
                                Dim String11 As String = ""
                                Try
                                    String7 = node3.SelectSingleNode("LEDGERNAME").InnerText
                                    String11 = node3.SelectSingleNode("AMOUNT").InnerText 'Amt/Debit/Credit
                                Catch ex As Exception
                                End Try
                                DGV_SalesExtract.Rows(DGV_SalesExtract.RowCount - 1).Cells(1).Value = String7 'Particulars-LedgerName
                                If String11.Contains("-") Then
                                    If String11.Contains("=") Then
                                        Dim String4() As String = String11.Split("=")
                                        DGV_SalesExtract.Rows(DGV_SalesExtract.RowCount - 1).Cells(4).Value = String4(1).Replace("-₹ ", "")
                                    Else
                                        DGV_SalesExtract.Rows(DGV_SalesExtract.RowCount - 1).Cells(4).Value = String11.Replace("-", "")
                                    End If
                                Else
                                    If String11.Contains("=") Then
                                        Dim String4() As String = String11.Split("=")
                                        DGV_SalesExtract.Rows(DGV_SalesExtract.RowCount - 1).Cells(5).Value = String4(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_SalesExtract.Rows(DGV_SalesExtract.RowCount - 1).Cells(5).Value = String11
                                    End If
                                End If
                            Else
                                DGV_SalesExtract.Rows.Add()
                                DGV_SalesExtract.Rows(DGV_SalesExtract.RowCount - 1).Cells(0).Value = DtSD1 'Salesdate
                                DGV_SalesExtract.Rows(DGV_SalesExtract.RowCount - 1).Cells(2).Value = SalVouType 'VoucherType
                                DGV_SalesExtract.Rows(DGV_SalesExtract.RowCount - 1).Cells(3).Value = SalVouNo 'No
                                DGV_SalesExtract.Rows(DGV_SalesExtract.RowCount - 1).Cells(6).Value = SalPartyLledger 'PartyLedger
                                DGV_SalesExtract.Rows(DGV_SalesExtract.RowCount - 1).Cells(7).Value = SalNarration 'Narration
                                DGV_SalesExtract.Rows(DGV_SalesExtract.RowCount - 1).Cells(10).Value = String1 'PartyGstinNo
                                DGV_SalesExtract.Rows(DGV_SalesExtract.RowCount - 1).Cells(11).Value = String8 'GSTRegType
                                DGV_SalesExtract.Rows(DGV_SalesExtract.RowCount - 1).Cells(12).Value = String9 'State
                                DGV_SalesExtract.Rows(DGV_SalesExtract.RowCount - 1).Cells(13).Value = String10 'POS

                                Dim String12 As String = ""
                                Dim String13 As String = ""
                                Try
                                    String12 = node3.SelectSingleNode("LEDGERNAME").InnerText
                                    String13 = node3.SelectSingleNode("AMOUNT").InnerText 'Amt/Debit/Credit
                                Catch ex As Exception
                                End Try
                                DGV_SalesExtract.Rows(DGV_SalesExtract.RowCount - 1).Cells(1).Value = String12 'Particulars-LedgerName
                                If String13.Contains("-") Then
                                    If String13.Contains("=") Then
                                        Dim String4() As String = String13.Split("=")
                                        DGV_SalesExtract.Rows(DGV_SalesExtract.RowCount - 1).Cells(4).Value = String4(1).Replace("-₹ ", "")
                                    Else
                                        DGV_SalesExtract.Rows(DGV_SalesExtract.RowCount - 1).Cells(4).Value = String13.Replace("-", "")
                                    End If
                                Else
                                    If String13.Contains("=") Then
                                        Dim String4() As String = String13.Split("=")
                                        DGV_SalesExtract.Rows(DGV_SalesExtract.RowCount - 1).Cells(5).Value = String4(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_SalesExtract.Rows(DGV_SalesExtract.RowCount - 1).Cells(5).Value = String13
                                    End If
                                End If

                            End If
                            EntryIndex = EntryIndex + 1
                        Next
                    Catch ex As Exception
                    End Try
                Next
            Catch ex As Exception
                ' A failure that escapes the per-field and per-list handlers, such as a reply with
                ' no document element, ends the run here. Rows already added to the grid are not
                ' written to any sheet.
                Call GlobalVariable1.EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Globals.ThisAddIn.Application.ScreenUpdating = True : Exit Sub
            End Try

            Try
                Dim Oconn As New OdbcConnection
                Dim dt As New DataTable
                Try
                    ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN is
                    ' chosen to match the bitness of the running process.
                    If IntPtr.Size = 4 Then
                        Oconn = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    ElseIf IntPtr.Size = 8 Then
                        Oconn = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    End If
                Catch ex As Exception
                End Try
                Dim Strsql As String = ""
                ' This fetches every ledger with its parent and primary group. They are matched to
                ' grid rows by ledger name below.
                Strsql = "Select $Name,$Parent,$_PrimaryGroup from ListofAllLedgers"
                ' Open is outside the inner Try. If the DSN cannot be reached, control jumps to
                ' the outer empty Catch, so cells 8 and 9 stay blank and the export still goes
                ' ahead.
                Oconn.Open()
                Dim oDataAdaptr As New OdbcDataAdapter(Strsql, Oconn)
                Try
                    oDataAdaptr.Fill(dt)
                Finally
                    oDataAdaptr.Dispose()
                    Oconn.Close()
                End Try
                ' Every ledger is compared with every grid row, so the work grows with ledgers
                ' times rows. The match ignores case, and a ledger that appears on several rows
                ' fills all of them.
                For Each oRow As DataRow In dt.Rows
                    For i As Integer = 0 To DGV_SalesExtract.RowCount - 1
                        If LCase(oRow(0)) = LCase(DGV_SalesExtract.Rows(i).Cells(1).Value) Then
                            DGV_SalesExtract.Rows(i).Cells(8).Value = oRow(1)
                            DGV_SalesExtract.Rows(i).Cells(9).Value = oRow(2)
                        End If
                    Next
                Next
            Catch ex As Exception
            End Try

            Try
                For i As Integer = 0 To DGV_SalesExtract.Rows.Count - 1
                    ' Cell 4 has any remaining minus signs removed first. Then both amount cells
                    ' keep only digits and dots. For example, "1,500.00" becomes "1500.00", and "
                    ' 80.00" becomes "80.00".
                    If DGV_SalesExtract.Rows(i).Cells(4).Value IsNot Nothing Then
                        DGV_SalesExtract.Rows(i).Cells(4).Value = (DGV_SalesExtract.Rows(i).Cells(4).Value.ToString).Replace("-", "")
                        Dim sFinal As String = CStr(DGV_SalesExtract.Rows(i).Cells(4).Value)
                        ' An empty string also equals Nothing here, so empty text skips the filter
                        ' and is written back unchanged.
                        If sFinal = Nothing Then
                        Else
                            ' The loop walks the original string while sFinal is rebuilt. Each
                            ' Replace removes every copy of a rejected character, so a repeated
                            ' comma is cleared the first time it is seen.
                            For Each c As Char In sFinal
                                If Not "0123456789.".Contains(c) Then
                                    sFinal = sFinal.Replace(CStr(c), String.Empty)
                                End If
                            Next
                        End If
                        DGV_SalesExtract.Rows(i).Cells(4).Value = sFinal
                    End If
                    If DGV_SalesExtract.Rows(i).Cells(5).Value IsNot Nothing Then
                        Dim sFinal As String = CStr(DGV_SalesExtract.Rows(i).Cells(5).Value)
                        If sFinal = Nothing Then
                        Else
                            For Each c As Char In sFinal
                                If Not "0123456789.".Contains(c) Then
                                    sFinal = sFinal.Replace(CStr(c), String.Empty)
                                End If
                            Next
                        End If
                        DGV_SalesExtract.Rows(i).Cells(5).Value = sFinal
                    End If
                Next
            Catch ex As Exception
            End Try

            DGV_SalesExtract.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_SalesExtract.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            ' GFName, gReSecFld and the workbook details feed the activity-log row written by
            ' TCAAT_AddTo_Table. The whole block is wrapped so a logging failure does not stop the
            ' export.
            GFName = "SalesRegister_Extract"
            Try
                Try : GetCompanyName() : Catch ex As Exception : End Try
                GlobalVariable1.ALgReActualFuncName = GFName
                GlobalVariable1.ALgReFirstFld = gReFirstFld
                GlobalVariable1.ALgReSecFld = gReSecFld

                Try : GlobalVariable1.ActivityLogWrkBkName = Globals.ThisAddIn.Application.ActiveWorkbook.Name : Catch ex As Exception : End Try
                Try : GlobalVariable1.ActivityLogWrkShtName = Globals.ThisAddIn.Application.ActiveSheet.Name : Catch ex As Exception : End Try
                Try : GlobalVariable1.ActivityLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName : Catch ex As Exception : End Try
                GlobalVariable1.ALgReintFld = "Sales - Extract"
                Call GlobalVariable1.TCAAT_AddTo_Table(1)
            Catch ex As Exception
            End Try

            ' Both branches insert a new sheet after the active one, which then becomes active,
            ' and name it from "SalesReg_Vouchers" through ListOfSheetNames. With an empty grid
            ' the sheet is left blank, and the row-2 check near the end writes "No Records Found"
            ' on it.
            If DGV_SalesExtract.RowCount = 0 Then
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim myNewSheetName As String = "SalesReg_Vouchers"
                Try
                    Dim strSheetName As String = GlobalVariable1.ListOfSheetNames(myNewSheetName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = strSheetName
                Catch ex As Exception
                End Try
            Else
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim myNewSheetName As String = "SalesReg_Vouchers"
                Try
                    Dim strSheetName As String = GlobalVariable1.ListOfSheetNames(myNewSheetName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = strSheetName
                Catch ex As Exception
                End Try
                ' The name of the new sheet is kept in Deleted_ShtName for use outside this
                ' method.
                Deleted_ShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                Try
                    GlobalVariable1.Delimiters()
                Catch ex As Exception
                End Try
                ' Grid column c goes to sheet column c + 1, so grid column 4 lands in E and grid
                ' column 5 in F. The header text fills row 1.
                For c As Integer = 0 To DGV_SalesExtract.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, c + 1) = DGV_SalesExtract.Columns(c).HeaderText.ToString
                Next
                Dim xlSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim misValue As Object = System.Reflection.Missing.Value
                With xlSheet
                    .Range("A1", misValue).EntireRow.Font.Bold = True
                    ' The data travels through the clipboard as tab-separated Unicode text without
                    ' headers. It is pasted from A2 so that row 1 keeps the headers written above.
                    DGV_SalesExtract.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    DGV_SalesExtract.SelectAll()
                    Dim mydata As String = TryCast(DGV_SalesExtract.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                    Clipboard.SetText(mydata, TextDataFormat.UnicodeText)
                    ' The target ends at the column given by ConvertToLetter(ColumnCount) and at
                    ' row RowCount + 1. For example, 50 grid rows fill sheet rows 2 to 51.
                    .Range("A2:" & ConvertToLetter(DGV_SalesExtract.ColumnCount) & DGV_SalesExtract.RowCount + 1, misValue).Select()
                    .Paste()
                    Clipboard.Clear()
                End With

                releaseObject1(xlSheet)

                With Globals.ThisAddIn.Application.ActiveSheet.Tab
                    .ColorIndex = 33
                End With

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                With Globals.ThisAddIn.Application.ActiveSheet
                    .UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                    .UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                    .Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                End With
                ' Selecting row 2 before setting FreezePanes keeps row 1, the header row, in view
                ' while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                With Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow
                    .VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
                End With
                With Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow
                    .HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                End With
                With Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font
                    .bold = True
                End With
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Dim ilCol As Object
                ' Any column wider than 80 after AutoFit is capped at 80 and set to wrap, so long
                ' text values stay readable without very wide columns.
                For ilCol = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, ilCol + 1).entirecolumn.select()
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, ilCol + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, ilCol + 1).select()
                Next

                Try
                    ' E and F hold the two amount columns from grid columns 4 and 5. Each style
                    ' change has its own Try, so a failure on one column does not skip the other.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception
                End Try
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("F:F").EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Try
                    ' Columns A, D, E and F are right-aligned, which overrides the left alignment
                    ' set on the used range above.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 1).select()
                Catch ex As Exception
                End Try

            End If
            GlobalVariable1.FreezeHeaderRow()

            'Delete unwanted columns from the excel sheet
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                Globals.ThisAddIn.Application.ScreenUpdating = False
                ' Columns 1 to 25 are checked from right to left. When a column is deleted, only
                ' the columns to its right shift, and those have already been checked, so no
                ' header is skipped. Any header matching one of these names is removed from the
                ' sheet.
                For i As Integer = 25 To 1 Step -1
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "Narration" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select()
                        Globals.ThisAddIn.Application.Selection.Delete()
                    End If
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "PartyName" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select()
                        Globals.ThisAddIn.Application.Selection.Delete()
                    End If
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "PartyGSTIN" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select()
                        Globals.ThisAddIn.Application.Selection.Delete()
                    End If
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "GST_Registration_Type" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select()
                        Globals.ThisAddIn.Application.Selection.Delete()
                    End If
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "State" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select()
                        Globals.ThisAddIn.Application.Selection.Delete()
                    End If
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "Place_of_Supply" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select()
                        Globals.ThisAddIn.Application.Selection.Delete()
                    End If
                Next
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.Cells(1, 1).select()

            Call GlobalVariable1.EndProgressBar()

            Try
                ' The temporary file from the parse fallback is removed if it exists, whether or
                ' not the fallback was used in this run.
                If System.IO.File.Exists(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\" & "test_Db.XML") Then
                    Call System.IO.File.Delete(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\" & "test_Db.XML")
                End If
            Catch ex As Exception
            End Try

            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                ' AutoFilter is applied to the region around A1, which is the header row and the
                ' pasted data.
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception
            End Try

            Try : GlobalVariable1.HormoniseColName() : Call GlobalVariable1.HormoniseWorksheetName() : Catch ex As Exception : End Try

            Try
                ' If the first five cells of row 2 are all empty, the sheet is treated as having
                ' no data. The whole sheet is cleared and a single "No Records Found" message is
                ' written in A1. This also covers the empty-grid branch above.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                End If
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
        Catch ex As Exception
            ' Any error not caught in an inner block ends the run here. The progress bar is closed
            ' and the error goes to cmdOK_Click, which shows it.
            Call GlobalVariable1.EndProgressBar()
            Throw
        End Try

    End Sub
End Class
