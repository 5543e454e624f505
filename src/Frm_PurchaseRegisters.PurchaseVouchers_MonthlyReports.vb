' Pulls one month of purchase vouchers as XML through Response_TallyRequest, flattens them into
' DGV_DisplayMonthWise with one row per ledger line, and writes that grid to a new sheet of the
' active Excel workbook. The request's date range comes from the form-level Month_StartDate and
' Month_EndDate. The sheet name comes from MonthName and the Details/Summary radio buttons,
' through GFName and ListOfSheetNames, so all of these must be set before the call. When the
' Parent or PrimaryGroup box is checked, an ODBC query over the ledger list fills those two grid
' columns by ledger name. The grid reaches Excel through the clipboard; after pasting, unchecked
' optional columns are deleted by header text, and Summary mode drops rows whose column E is
' blank.
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.IO
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates
Imports System.Xml
Imports System.Text.RegularExpressions
Imports System.Management
Imports Newtonsoft.Json
Imports System.Data.Odbc
Imports System.ComponentModel
Partial Public Class Frm_PurchaseRegisters
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' The grid must have at least 14 columns, because cells 0 to 13 are written by index: 0 date,
    ''' 1 ledger, 2 voucher type, 3 voucher number, 4 amounts that had a minus sign, 5 amounts
    ''' without one, 6 party, 7 narration, 8 and 9 the ODBC parent and primary group, and 10 to 13
    ''' GSTIN, registration type, state and place of supply. An active workbook and sheet are also
    ''' required, since every Excel step goes through ActiveWorkbook and ActiveSheet.
    ''' </summary>
    Private Sub PurchaseVouchers_MonthlyReports()
        ' Alerts and screen updates stay off while the grid and sheet are built. Only the early
        ' exits after a request failure or a parse failure set ScreenUpdating back to True.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' The DataSource must be cleared before Rows.Clear, because a data-bound DataGridView
        ' refuses Rows.Clear and Rows.Add, and every row below is added by hand.
        DGV_DisplayMonthWise.DataSource = Nothing
        DGV_DisplayMonthWise.Rows.Clear()
        Dim strRes As String
        Try
            STartProgressBar()
            strRes = Nothing
            ' The request goes into the form-level RequestXML rather than being passed along,
            ' because Response_TallyRequest takes no arguments; it must be assigned before that
            ' call.
            RequestXML = Nothing
            Try
                ' Asks for the Purchase Vouchers report as XML for the dates from Month_StartDate
                ' to Month_EndDate. Both dates are pasted in as text between literal double
                ' quotes, so their format is whatever those fields hold; nothing here checks or
                ' converts them.
                RequestXML = "<ENVELOPE>" & _
              "<HEADER>" & _
               "<VERSION>1</VERSION>" & _
               "<TALLYREQUEST>Export</TALLYREQUEST>" & _
               "<TYPE>Data</TYPE>" & _
               "<ID>Purchase Vouchers</ID>" & _
               "</HEADER>" & _
               "<BODY>" & _
               "<DESC>" & _
               "<STATICVARIABLES>" & _
               "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & _
               "<SVFROMDATE TYPE=""Date"">""" & Month_StartDate & """</SVFROMDATE>" & _
               "<SVTODATE TYPE=""Date"">""" & Month_EndDate & """</SVTODATE>" & _
               "</STATICVARIABLES>" & _
               "<TDL>" & _
               "<TDLMESSAGE>" & _
               "<REPORT NAME=""Purchase Vouchers"" ISMODIFY=""Yes"">" & _
               "</REPORT>" & _
               "</TDLMESSAGE>" & _
               "</TDL>" & _
               "</DESC>" & _
               "</BODY>" & _
               "</ENVELOPE>"

                strRes = Nothing
                strRes = Response_TallyRequest()
                Try
                    ' Strips every question mark from the reply. If Response_TallyRequest returned
                    ' Nothing, Replace throws, the empty Catch swallows it, and the Nothing test
                    ' after the request block then ends the method.
                    strRes = strRes.Replace("?", "")
                Catch ex As Exception

                End Try

                Try
                    HttpReplace()
                Catch ex As Exception
                End Try


            Catch ex As Exception
                ' A failure while building the request or calling Response_TallyRequest ends the
                ' run here, before any grid row or worksheet is created, and turns ScreenUpdating
                ' back on.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try

            ' VB treats Nothing and "" as equal for strings, so an empty reply also ends the run
            ' here, without a message and before any sheet is added.
            If strRes = Nothing Then
                EndProgressBar()
                Exit Sub
            End If

            Try
                Dim input As String = strRes
                ' Removes the encoded carriage-return and line-feed entities, and &quot;, from the
                ' raw text before parsing. Multi-line narrations therefore collapse with no
                ' separator: "Line1&#13;&#10;Line2" becomes "Line1Line2". Quote characters are
                ' deleted from every value rather than decoded.
                Dim pattern As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim replacement As String = ""
                Dim result As String = pattern.Replace(input, replacement)
                strRes = result
            Catch ex As Exception
            End Try
            Try
                ' Chr(5) is a control character that XML 1.0 does not allow, so a single one would
                ' make the parse fail; each one becomes a space instead.
                strRes = strRes.Replace(Chr(5), " ")
            Catch ex As Exception
            End Try
            Try
                Dim doc As New XmlDocument()
                ' With no resolver, the parser does not fetch any external DTD or entity that the
                ' reply refers to.
                doc.XmlResolver = Nothing
                Try
                    doc.Load(New StringReader(strRes))
                Catch ex As Exception
                    ' When the cleaned text still fails to parse, GetNewXMLFile is given the text
                    ' and the document is read from test_Db.XML under pfFolderPath instead. If
                    ' that second load fails, the outer Catch shows the message and exits. The
                    ' file is deleted near the end, on the branch that writes rows.
                    GetNewXMLFile(strRes)
                    doc.Load(pfFolderPath + "\WINCER\T_CAAT\test_Db.XML")
                End Try

                ' Every VOUCHER node adds at least one grid row, even one with no ledger entries,
                ' so the grid is empty only when the reply holds no vouchers. Voucher order in the
                ' reply becomes row order on the sheet.
                Dim nodes As XmlNodeList = doc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/TALLYMESSAGE/VOUCHER")
                For Each node As XmlNode In nodes
                    Dim VchDate As String = Nothing
                    Dim VoucherType As String = Nothing
                    Dim VoucherNumber As String = Nothing
                    Dim PartyLedgerName As String = Nothing
                    Dim Narration As String = Nothing
                    Dim PartyGSTIN As String = Nothing
                    Dim GSTREGISTRATIONTYPE As String = Nothing
                    Dim STATENAME As String = Nothing
                    Dim PlaceOfSupply As String = Nothing

                    Dim ModifiedVchDate As String = Nothing

                    ' Each header field is read in its own Try. A missing element makes
                    ' SelectSingleNode return Nothing and InnerText throw, so only that field
                    ' stays Nothing while the others are still read.
                    Try
                        VchDate = node.SelectSingleNode("DATE").InnerText
                    Catch ex As Exception
                    End Try
                    Try
                        VoucherType = node.SelectSingleNode("VOUCHERTYPENAME").InnerText
                    Catch ex As Exception
                    End Try
                    Try
                        VoucherNumber = node.SelectSingleNode("VOUCHERNUMBER").InnerText
                    Catch ex As Exception

                    End Try
                    Try
                        PartyLedgerName = node.SelectSingleNode("PARTYLEDGERNAME").InnerText
                    Catch ex As Exception

                    End Try
                    Try
                        Narration = node.SelectSingleNode("NARRATION").InnerText
                    Catch ex As Exception
                    End Try
                    Try
                        PartyGSTIN = node.SelectSingleNode("PARTYGSTIN").InnerText
                    Catch ex As Exception

                    End Try
                    Try
                        GSTREGISTRATIONTYPE = node.SelectSingleNode("GSTREGISTRATIONTYPE").InnerText
                    Catch ex As Exception

                    End Try
                    Try
                        STATENAME = node.SelectSingleNode("STATENAME").InnerText
                    Catch ex As Exception

                    End Try
                    Try
                        PlaceOfSupply = node.SelectSingleNode("PLACEOFSUPPLY").InnerText
                    Catch ex As Exception

                    End Try

                    Try
                        ' DATE is read as yyyyMMdd, so "20240415" becomes "15", the name from
                        ' getMonthName("04"), then "2024", joined by spaces. A Nothing or empty
                        ' date leaves ModifiedVchDate as Nothing. A date shorter than eight
                        ' characters never reaches this block; it leaves the date cell empty.
                        If VchDate IsNot Nothing AndAlso VchDate.Length >= 8 Then
                            ModifiedVchDate = CDate(VchDate.Substring(6, 2) + "/" + VchDate.Substring(4, 2) + "/" + VchDate.Substring(0, 4))
                            ModifiedVchDate = VchDate.Substring(6, 2) + " " + getMonthName(VchDate.Substring(4, 2)) + " " + VchDate.Substring(0, 4)
                        End If
                    Catch ex As Exception
                        ' Builds the same text as the Try branch, so the date cell reads the same
                        ' whichever way that branch ends.
                        ModifiedVchDate = VchDate.Substring(6, 2) + " " + getMonthName(VchDate.Substring(4, 2)) + " " + VchDate.Substring(0, 4)
                    End Try

                    ' The voucher's first row is created before its entries are read; the first
                    ' entry found, from whichever of the three lists has one, fills that row's
                    ' ledger and amount cells. Header fields are copied onto every row of the
                    ' voucher, so each row stays complete after filtering or sorting on the sheet.
                    DGV_DisplayMonthWise.Rows.Add()
                    DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(0).Value = ModifiedVchDate
                    DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(2).Value = VoucherType
                    DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(3).Value = VoucherNumber
                    DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(6).Value = PartyLedgerName
                    DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(7).Value = Narration
                    DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(10).Value = PartyGSTIN
                    DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(11).Value = GSTREGISTRATIONTYPE
                    DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(12).Value = STATENAME
                    DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(13).Value = PlaceOfSupply

                    ' The dot is part of the element name, so this selects child elements
                    ' literally named LEDGERENTRIES.LIST.
                    Dim nodesLedgerEntries As XmlNodeList = node.SelectNodes("LEDGERENTRIES.LIST")
                    ' i is shared by the three entry loops below and never reset between them, so
                    ' only the very first entry of the voucher reuses the row above. Example: one
                    ' LEDGERENTRIES entry and two ALLLEDGERENTRIES entries give three rows; the
                    ' first is filled here and the other two are added in the second loop.
                    Dim i As Integer = 0
                    For Each child As XmlNode In nodesLedgerEntries
                        If i = 0 Then
                            Dim LedgerName As String = ""
                            Dim Amount As String = ""
                            ' LedgerName and Amount start as "" so the string tests below never
                            ' see Nothing. Both reads share one Try, so a missing LEDGERNAME also
                            ' leaves Amount empty, and an empty Amount lands in cell 5 as "".
                            Try
                                LedgerName = child.SelectSingleNode("LEDGERNAME").InnerText
                                Amount = child.SelectSingleNode("AMOUNT").InnerText
                            Catch ex As Exception

                            End Try
                            DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(1).Value = LedgerName
                            ' The sign decides the column: text containing a minus goes to cell 4
                            ' with the minus removed, and other text goes to cell 5 as is.
                            ' Example: "-1250.00" puts "1250.00" in cell 4, while "1250.00" goes
                            ' to cell 5. When the text holds "=", only the part between the first
                            ' "=" and any second one is kept. From that part "-₹ " is stripped on
                            ' the minus side and " ₹ " on the other, and the later cleanup removes
                            ' any character left over.
                            If Amount.Contains("-") Then
                                If Amount.Contains("=") Then
                                    Dim AmountArray() As String = Amount.Split("=")
                                    DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = AmountArray(1).Replace("-₹ ", "")
                                Else
                                    DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = Amount.Replace("-", "")
                                End If

                            Else
                                If Amount.Contains("=") Then
                                    Dim AmountArray() As String = Amount.Split("=")
                                    DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = AmountArray(1).Replace(" ₹ ", "")
                                Else
                                    DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = Amount
                                End If
                            End If
                        Else
                            ' Each later entry gets its own row, with the voucher's header fields
                            ' copied again so the row matches the first.
                            DGV_DisplayMonthWise.Rows.Add()
                            DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(0).Value = ModifiedVchDate
                            DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(2).Value = VoucherType
                            DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(3).Value = VoucherNumber
                            DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(6).Value = PartyLedgerName
                            DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(7).Value = Narration
                            DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(10).Value = PartyGSTIN
                            DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(11).Value = GSTREGISTRATIONTYPE
                            DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(12).Value = STATENAME
                            DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(13).Value = PlaceOfSupply

                            Dim LedgerName As String = ""
                            Dim Amount As String = ""
                            Try
                                LedgerName = child.SelectSingleNode("LEDGERNAME").InnerText
                                Amount = child.SelectSingleNode("AMOUNT").InnerText
                            Catch ex As Exception

                            End Try
                            DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(1).Value = LedgerName
                            If Amount.Contains("-") Then
                                If Amount.Contains("=") Then
                                    Dim AmountArray() As String = Amount.Split("=")
                                    DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = AmountArray(1).Replace("-₹ ", "")
                                Else
                                    DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = Amount.Replace("-", "")
                                End If

                            Else
                                If Amount.Contains("=") Then
                                    Dim AmountArray() As String = Amount.Split("=")
                                    DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = AmountArray(1).Replace(" ₹ ", "")
                                Else
                                    DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = Amount
                                End If
                            End If
                        End If
                        i = i + 1
                    Next

                    ' A failure anywhere in this list is swallowed; the rows already added for it
                    ' are kept, and the run goes on to the inventory allocations of the same
                    ' voucher.
                    Try

                        Dim nodesAllLedgerEntries As XmlNodeList = node.SelectNodes("ALLLEDGERENTRIES.LIST")
                        For Each child As XmlNode In nodesAllLedgerEntries
                            If i = 0 Then
                                Dim LedgerName As String = ""
                                Dim Amount As String = ""
                                Try
                                    LedgerName = child.SelectSingleNode("LEDGERNAME").InnerText
                                    Amount = child.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(1).Value = LedgerName
                                If Amount.Contains("-") Then
                                    If Amount.Contains("=") Then
                                        Dim AmountArray() As String = Amount.Split("=")
                                        DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = AmountArray(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = Amount.Replace("-", "")
                                    End If
                                Else
                                    If Amount.Contains("=") Then
                                        Dim AmountArray() As String = Amount.Split("=")
                                        DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = AmountArray(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = Amount
                                    End If
                                End If
                            Else
                                DGV_DisplayMonthWise.Rows.Add()
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(0).Value = ModifiedVchDate
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(2).Value = VoucherType
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(3).Value = VoucherNumber
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(6).Value = PartyLedgerName
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(7).Value = Narration
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(10).Value = PartyGSTIN
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(11).Value = GSTREGISTRATIONTYPE
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(12).Value = STATENAME
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(13).Value = PlaceOfSupply

                                Dim LedgerName As String = ""
                                Dim Amount As String = ""
                                Try
                                    LedgerName = child.SelectSingleNode("LEDGERNAME").InnerText
                                    Amount = child.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(1).Value = LedgerName
                                If Amount.Contains("-") Then
                                    If Amount.Contains("=") Then
                                        Dim AmountArray() As String = Amount.Split("=")
                                        DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = AmountArray(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = Amount.Replace("-", "")
                                    End If

                                Else
                                    If Amount.Contains("=") Then
                                        Dim AmountArray() As String = Amount.Split("=")
                                        DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = AmountArray(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = Amount
                                    End If
                                End If
                            End If
                            i = i + 1
                        Next

                    Catch ex As Exception

                    End Try


                    Try
                        ' Selects the accounting allocations nested under every inventory entry of
                        ' the voucher, in document order. Each allocation adds a row, except that
                        ' the first one fills the voucher's existing row when neither earlier list
                        ' had an entry.
                        Dim nodesAllInvLedgerEntries As XmlNodeList = node.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                        For Each child As XmlNode In nodesAllInvLedgerEntries
                            If i = 0 Then
                                Dim LedgerName As String = ""
                                Dim Amount As String = ""
                                Try
                                    LedgerName = child.SelectSingleNode("LEDGERNAME").InnerText
                                    Amount = child.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(1).Value = LedgerName
                                If Amount.Contains("-") Then
                                    If Amount.Contains("=") Then
                                        Dim AmountArray() As String = Amount.Split("=")
                                        DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = AmountArray(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = Amount.Replace("-", "")
                                    End If
                                Else
                                    If Amount.Contains("=") Then
                                        Dim AmountArray() As String = Amount.Split("=")
                                        DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = AmountArray(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = Amount
                                    End If
                                End If
                            Else
                                DGV_DisplayMonthWise.Rows.Add()
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(0).Value = ModifiedVchDate
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(2).Value = VoucherType
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(3).Value = VoucherNumber
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(6).Value = PartyLedgerName
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(7).Value = Narration
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(10).Value = PartyGSTIN
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(11).Value = GSTREGISTRATIONTYPE
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(12).Value = STATENAME
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(13).Value = PlaceOfSupply

                                Dim LedgerName As String = ""
                                Dim Amount As String = ""
                                Try
                                    LedgerName = child.SelectSingleNode("LEDGERNAME").InnerText
                                    Amount = child.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(1).Value = LedgerName
                                If Amount.Contains("-") Then
                                    If Amount.Contains("=") Then
                                        Dim AmountArray() As String = Amount.Split("=")
                                        DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = AmountArray(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = Amount.Replace("-", "")
                                    End If

                                Else
                                    If Amount.Contains("=") Then
                                        Dim AmountArray() As String = Amount.Split("=")
                                        DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = AmountArray(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = Amount
                                    End If

                                End If
                            End If
                            i = i + 1
                        Next

                    Catch ex As Exception
                    End Try

                Next
            Catch ex As Exception
                ' A parse or row-building failure reports the message and ends the run; rows
                ' already added stay in the grid, but no sheet is created.
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            ' The ledger lookup runs only when one of the two boxes is checked; otherwise cells 8
            ' and 9 stay empty, and their sheet columns are deleted later by header.
            If Chk_MW_Trans_Parent.Checked = True Or Chk_MW_Trans_PriGrp.Checked = True Then
                Try
                    Dim DBConn As New OdbcConnection
                    Dim DTable As New DataTable
                    Try
                        ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, and the ODBC
                        ' driver manager only sees DSNs of the process's own bitness, so the DSN
                        ' name is chosen to match. Both strings point at port 9000 on the local
                        ' machine.
                        If IntPtr.Size = 4 Then
                            DBConn = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                        ElseIf IntPtr.Size = 8 Then
                            DBConn = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                        End If
                    Catch ex As Exception
                    End Try
                    Dim sqlQuery As String = ""
                    ' Returns one row per ledger (name, parent group and primary group), which the
                    ' loop below reads by position as columns 0, 1 and 2.
                    sqlQuery = "Select $Name,$Parent,$_PrimaryGroup from ListofAllLedgers"



                    ' Any failure from here on, such as nothing answering on port 9000, lands in
                    ' the catch below, which shows it. The Parent and PrimaryGroup columns then
                    ' stay empty.
                    Try
                        DBConn.Open()
                        Dim DAdapter As New OdbcDataAdapter(sqlQuery, DBConn)

                        DAdapter.Fill(DTable)
                        DBConn.Close()
                    Finally
                        ' The connection is disposed even when Open or Fill throws; that exception
                        ' still reaches the Catch below.
                        DBConn.Dispose()
                    End Try

                    ' Each ledger is checked against every grid row, so the cost grows as ledgers
                    ' times rows. Names compare without case, so ledger "Freight" fills rows
                    ' showing "FREIGHT"; every matching row gets the parent and primary group.
                    For Each Dtr As DataRow In DTable.Rows
                        For i = 0 To DGV_DisplayMonthWise.RowCount - 1
                            If LCase(Dtr(0)) = LCase(DGV_DisplayMonthWise.Rows(i).Cells(1).Value) Then
                                DGV_DisplayMonthWise.Rows(i).Cells(8).Value = Dtr(1)
                                DGV_DisplayMonthWise.Rows(i).Cells(9).Value = Dtr(2)
                            End If
                        Next
                    Next

                Catch ex As Exception
                    ' Unlike the earlier failures, this Catch does not exit, so the sheet is still
                    ' written after the message is shown.
                    EndProgressBar()
                    MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End Try
            End If
            ' Reduces both amount columns to digits and decimal points so Excel reads them as
            ' numbers after the paste. Example: "1,25,000.00" becomes "125000.00". Cells that are
            ' Nothing, such as cell 4 on rows without a minus-signed amount, are skipped.
            Try
                Dim rcount As Integer = DGV_DisplayMonthWise.Rows.Count - 1
                For k = 0 To rcount
                    If Not DGV_DisplayMonthWise.Rows(k).Cells(4).Value Is Nothing Then
                        ' Cell 4 loses any remaining minus sign first. An empty string fails the
                        ' Nothing test, skips the character scan and is written back as is.
                        DGV_DisplayMonthWise.Rows(k).Cells(4).Value = DGV_DisplayMonthWise.Rows(k).Cells(4).Value.ToString.Replace("-", "")
                        Dim countableObject As Object = DGV_DisplayMonthWise.Rows(k).Cells(4).Value
                        Dim countStr As String
                        countStr = countableObject
                        If countStr <> Nothing Then
                            Dim countChar As String
                            countChar = countStr
                            ' countChar keeps the original text, so the index walks the unchanged
                            ' string while each Replace removes every copy of an unwanted
                            ' character from countStr at once.
                            For index As Integer = 0 To countChar.Length - 1
                                Select Case countChar(index)
                                    Case "."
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
                                    Case Else
                                        countStr = countStr.Replace(countChar(index), String.Empty)
                                End Select
                            Next
                        End If
                        DGV_DisplayMonthWise.Rows(k).Cells(4).Value = countStr
                    End If



                    ' Cell 5 goes through the same filter; any minus sign is dropped too, since it
                    ' is not in the allowed set.
                    If Not DGV_DisplayMonthWise.Rows(k).Cells(5).Value Is Nothing Then
                        Dim countableObject2 As Object = DGV_DisplayMonthWise.Rows(k).Cells(5).Value
                        Dim countStr2 As String
                        countStr2 = countableObject2
                        If countStr2 <> Nothing Then
                            Dim countChar2 As String
                            countChar2 = countStr2
                            For index2 As Integer = 0 To countChar2.Length - 1
                                Select Case countChar2(index2)
                                    Case "."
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
                                    Case Else
                                        countStr2 = countStr2.Replace(countChar2(index2), String.Empty)
                                End Select
                            Next
                        End If
                        DGV_DisplayMonthWise.Rows(k).Cells(5).Value = countStr2
                    End If
                Next
            Catch ex As Exception

            End Try

            DGV_DisplayMonthWise.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_DisplayMonthWise.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            ' Turns MonthName and the Details/Summary choice into the GFName key used for the
            ' sheet name. Example: "AllVch_August" with Details gives "PurcReg_Det_Aug". Some
            ' months use three letters and some the full name, and the keys must match
            ' ListOfSheetNames exactly. With an unknown MonthName, or with neither button checked,
            ' GFName keeps whatever value it already held.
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


            ' An empty grid still gets a sheet, named and recorded like a normal month, that holds
            ' only the "No Records Found" text. This branch exits early, so the formatting,
            ' autofilter and column steps below are skipped.
            If DGV_DisplayMonthWise.RowCount = 0 Then
                ' Worksheets.Add with Before omitted and After set to the active sheet puts the
                ' new sheet right after it. The new sheet then becomes the active one, which is
                ' why every later step works on ActiveSheet.
                Dim worksheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim Vchtitle As String = GFName
                Try
                    ' If GFName has no entry in ListOfSheetNames, or the name is already taken,
                    ' the empty Catch skips both the rename and the Ary_SelectedMonthNames entry,
                    ' leaving Excel's default sheet name.
                    Dim VchName As String = ListOfSheetNames(Vchtitle)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Vch_" + VchName
                    Ary_SelectedMonthNames.Add(VchName)
                Catch
                End Try
                Try

                    ' A1:XFD1048576 spans every cell of a worksheet in the current file format, so
                    ' the whole sheet is emptied.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception
                End Try
                EndProgressBar()
                Exit Sub
            Else


                Dim worksheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                Dim Vchtitle As String = GFName
                Try
                    Dim VchName As String = ListOfSheetNames(Vchtitle)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Vch_" + VchName
                    Ary_SelectedMonthNames.Add(VchName)
                Catch
                End Try

                Try
                    Delimiters()
                Catch ex As Exception
                End Try

                ' The header row comes from the grid's HeaderText values in grid order. The column
                ' deletion further down finds optional columns by matching this text, so renaming
                ' a grid header means changing the matching string there too.
                For i = 0 To DGV_DisplayMonthWise.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = DGV_DisplayMonthWise.Columns(i).HeaderText.ToString
                Next


                With Globals.ThisAddIn.Application.ActiveSheet
                    .Range("A1").EntireRow.Font.Bold = True
                End With

                ' EnableWithoutHeaderText copies only the data, as tab-separated Unicode text.
                ' Pasting it into a selection of the same size puts grid row k on sheet row k+2.
                ' Example: 30 grid rows fill sheet rows 2 to 31. This replaces whatever the user
                ' had on the clipboard, and the clipboard is cleared afterwards.
                DGV_DisplayMonthWise.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_DisplayMonthWise.SelectAll()
                Dim dataObj As DataObject = DGV_DisplayMonthWise.GetClipboardContent()
                Dim strdata1 As String = TryCast(dataObj.GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(strdata1, TextDataFormat.UnicodeText)


                With Globals.ThisAddIn.Application.ActiveSheet
                    .Range("A2:" + ConvertToLetter(DGV_DisplayMonthWise.ColumnCount) + CStr(DGV_DisplayMonthWise.RowCount + 1)).Select()
                    .Paste()
                End With
                System.Windows.Forms.Clipboard.Clear()

                releaseObject1(worksheet)
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft

                ' FreezePanes freezes the rows above the active cell, so selecting row 2 first
                ' keeps only the header row fixed while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).entirerow.font.bold = True

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                ' Columns wider than 80 after autofit are capped at 80 and switched to wrapped
                ' text, so long narrations wrap instead of stretching the sheet.
                For j = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1).entirecolumn.select
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1).select
                Next

                Try
                    ' Columns E and F hold the grid's cells 4 and 5, the cleaned amounts; the
                    ' built-in Comma style gives them thousands separators.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").EntireColumn.Select
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception
                End Try
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("F:F").EntireColumn.Select
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception
                End Try

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).select
                Try
                    ' Right-aligns columns A, D, E and F. Application.Cells refers to the active
                    ' sheet, so Cells(1, 4) to Cells(1, 6) are D, E and F. Each step goes through
                    ' Select and Selection, so the new sheet must still be active.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()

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

                FreezeHeaderRow()

                If Rb_MW_Details.Checked = True Then

                ElseIf Rb_MW_Summary.Checked = True Then
                    Try
                        ' Summary keeps only rows with a value in column E, meaning the amounts
                        ' that carried a minus sign. Example: a voucher with one minus-signed line
                        ' and two unsigned lines keeps one row. SpecialCells throws when the
                        ' column has no blank cells, and the empty Catch lets that pass.
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("E").SpecialCells(Excel.XlCellType.xlCellTypeBlanks).EntireRow.Delete()
                    Catch ex As Exception
                    End Try
                End If

                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    Dim q As Integer = 25
                    ' Scans header cells from column 25 down to 1, so deleting a column shifts
                    ' only the columns to its right, which have already been checked. Each
                    ' unchecked option deletes the column whose header equals its text exactly; 25
                    ' starts past the last column the grid writes by index.
                    Do While (q >= 1)
                        If Chk_MW_Trans_PriGrp.Checked = False Then
                            If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, q).Value = "PrimaryGroup" Then
                                Globals.ThisAddIn.Application.ActiveSheet.Columns(q).Select
                                Globals.ThisAddIn.Application.Selection.Delete()
                            End If
                        End If
                        If Chk_MW_Trans_Parent.Checked = False Then
                            If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, q).Value = "Parent" Then
                                Globals.ThisAddIn.Application.ActiveSheet.Columns(q).Select
                                Globals.ThisAddIn.Application.Selection.Delete()
                            End If
                        End If
                        If Chk_MW_Narration.Checked = False Then
                            If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, q).Value = "Narration" Then
                                Globals.ThisAddIn.Application.ActiveSheet.Columns(q).Select
                                Globals.ThisAddIn.Application.Selection.Delete()
                            End If
                        End If
                        If Chk_MW_PartyLedgerName.Checked = False Then
                            If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, q).Value = "PartyName" Then
                                Globals.ThisAddIn.Application.ActiveSheet.Columns(q).Select
                                Globals.ThisAddIn.Application.Selection.Delete()
                            End If
                        End If
                        If Chk_MW_PartyGSTIN.Checked = False Then
                            If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, q).Value = "PartyGSTIN" Then
                                Globals.ThisAddIn.Application.ActiveSheet.Columns(q).Select
                                Globals.ThisAddIn.Application.Selection.Delete()
                            End If
                        End If
                        If Chk_MW_GSTRegType.Checked = False Then
                            If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, q).Value = "GST_Registration_Type" Then
                                Globals.ThisAddIn.Application.ActiveSheet.Columns(q).Select
                                Globals.ThisAddIn.Application.Selection.Delete()
                            End If
                        End If
                        If Chk_MW_StateName.Checked = False Then
                            If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, q).Value = "State" Then
                                Globals.ThisAddIn.Application.ActiveSheet.Columns(q).Select
                                Globals.ThisAddIn.Application.Selection.Delete()
                            End If
                        End If
                        If Chk_MW_PlaceofSupply.Checked = False Then
                            If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, q).Value = "Place_of_Supply" Then
                                Globals.ThisAddIn.Application.ActiveSheet.Columns(q).Select
                                Globals.ThisAddIn.Application.Selection.Delete()
                            End If
                        End If
                        q = q - 1
                    Loop
                Catch ex As Exception
                End Try

                Globals.ThisAddIn.Application.Cells(1, 1).select
                EndProgressBar()

                Try
                    ' Removes the file that the parse fallback loads from, whether or not this run
                    ' used it.
                    If File.Exists(pfFolderPath + "\WINCER\T_CAAT\test_Db.XML") Then
                        File.Delete(pfFolderPath + "\WINCER\T_CAAT\test_Db.XML")
                    End If
                Catch ex As Exception

                End Try

                Try
                    Globals.ThisAddIn.Application.Range("A1").Select
                    ' AutoFilter called with no arguments toggles the filter buttons on the region
                    ' around A1; on this newly added sheet it turns them on.
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                Catch ex As Exception

                End Try

                Try
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception

                End Try


            End If

            Try
                ' If A2 to E2 are all empty after the deletions above, the sheet is cleared and
                ' marked "No Records Found", like the empty-grid case. Example: Summary mode with
                ' no minus-signed amount deletes every data row and ends here. An empty cell
                ' compares equal to Nothing, and so does a cell holding "".
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                End If
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

        Catch ex As Exception
            ' Catches anything not handled above, including failures in the clipboard paste and
            ' the formatting steps that have no Try of their own, and shows the message.
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            EndProgressBar()
        End Try


    End Sub

End Class
