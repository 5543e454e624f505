' Pulls purchase vouchers from Tally with an XML export request, turns each voucher into one grid
' row per ledger line, and copies that grid onto a new Excel worksheet in the active workbook. The
' Tally Gateway or Custom radio choice decides the request. The reply is then stripped of encoded
' line breaks, quote entities, question marks and character code 5 before it is parsed with XPath.
' Each voucher's date, type, number and party name are repeated on every row it produces, while
' the ledger name and amount change per row, with amounts split by sign between two columns. The
' filled Dgv_Purchase grid is pasted through the clipboard, formatted and filtered, and the sheet
' is replaced by a "No Records Found" note when its second row comes out empty.
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Xml
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_PurchaseRegisters
    Inherits Form

    ''' <summary>
    ''' Works directly against the live Excel application from Globals.ThisAddIn. Rows are appended
    ''' to Dgv_Purchase, which this method never clears, so any rows already in the grid are pasted
    ''' along with the new ones.
    ''' </summary>
    Private Sub PurchaseBasic4Columnar()

        ' Alerts and screen updating stay off for the run; the Finally at the end turns both back
        ' on.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False

        ' Holds the raw Tally reply, which goes through several text clean-ups before parsing; a
        ' Nothing or empty value ends the run early.
        Dim SResponseXML As String
        'Declare a XMLNode
        Dim aXMLNode As XmlNode

        ' Voucher header fields that are copied onto every row a voucher produces.
        Dim insGstNo As String
        Dim insVchNo As String
        Dim insVchType As String
        Dim insLedName As String
        Dim insDate As String

        Try
            ' Bare .Rows, .RowCount and .Columns below refer to Dgv_Purchase, except inside the
            ' nested With blocks for a single grid row and for the worksheet.
            With Dgv_Purchase
                ' This check runs before the progress bar starts, so this return has nothing to
                ' close; only the date parts are compared, so two times on the same day pass.
                If Dtp_StartDate.Value.Date > Dtp_EndDate.Value.Date Then
                    MessageBox.Show("Check the Start and End Period dates.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

                ' Every later early exit calls EndProgressBar to balance this call, and so does
                ' the normal path near the end.
                GlobalVariable1.STartProgressBar()

                'Sets the values to be sent to Tally Response file
                SResponseXML = Nothing

                GlobalVariable1.RequestXML = Nothing

                'Fetching the value from Tally
                Try
                    ' The gateway request asks for the report with no period, while the Custom
                    ' request adds SVFROMDATE and SVTODATE from the two pickers; if neither option
                    ' is checked RequestXML stays Nothing.
                    If Rb_TallyGateway.Checked = True Then
                        GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Purchase Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Purchase Vouchers"" ISMODIFY=""Yes""></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                    ElseIf Rb_Custom.Checked = True Then
                        ' Dates are written as day/month/year without zero padding, so day 5 of
                        ' month 4 is sent as 5/4 followed by the four-digit year.
                        GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Purchase Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=""Date"">" & Dtp_StartDate.Value.Day & "/" & Dtp_StartDate.Value.Month & "/" & Dtp_StartDate.Value.Year & "</SVFROMDATE><SVTODATE TYPE=""Date"">" & Dtp_EndDate.Value.Day & "/" & Dtp_EndDate.Value.Month & "/" & Dtp_EndDate.Value.Year & "</SVTODATE></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Purchase Vouchers"" ISMODIFY=""Yes""></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                    End If
                    'to resend the new request xml to server if error happens during authentication
                    Try
                        gReSecFld = GlobalVariable1.RequestXML
                    Catch ex As Exception
                    End Try

                    SResponseXML = Nothing
                    ' RequestXML and gReSecFld are both set before this call. Any exception from
                    ' it, including a failed connection, goes to the catch below, which ends the
                    ' run with a connection message.
                    SResponseXML = GlobalVariable1.Response_TallyRequest()
                    Try
                        ' Removes every question mark from the reply text; if the reply is
                        ' Nothing, the exception is swallowed and the Nothing check further down
                        ' ends the run.
                        SResponseXML = SResponseXML.Replace("?", "")
                    Catch ex As Exception

                    End Try
                    Try
                        ' HttpReplace runs here after the reply arrives and again once the
                        ' connection block is done; any exception it raises is ignored both times.
                        HttpReplace()
                    Catch ex As Exception

                    End Try
                Catch ex As Exception
                    ' Screen updating is turned back on before the message box; the Finally
                    ' restores it again, along with alerts.
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try

                Try
                    HttpReplace()
                Catch ex As Exception

                End Try

                ' In Visual Basic a string compared with Nothing also matches the empty string, so
                ' an empty reply ends the run here too; the Finally still restores alerts and
                ' screen updating.
                If SResponseXML = Nothing Then
                    EndProgressBar()

                    Exit Sub
                End If

                Try
                    ' The alternation tries the CR LF pair first, so an encoded line-break pair
                    ' goes in a single match. All four forms are removed outright, so quote
                    ' characters encoded as entities disappear instead of being decoded.
                    Dim pattern As String = "&#13;&#10;|&#10;|&#13;|&quot;"
                    Dim str As String = SResponseXML
                    Dim rgx As Regex = New Regex(pattern, RegexOptions.Compiled)

                    Dim result As String = rgx.Replace(str, "")
                    SResponseXML = result

                Catch ex As Exception
                End Try

                Try
                    ' Character code 5 becomes a space, so the characters on either side stay
                    ' apart instead of running together.
                    SResponseXML = SResponseXML.Replace(Convert.ToChar(5), " ") 'hex value for character in tally will be caught and replaced by SPACE

                Catch ex As Exception

                End Try

                Try
                    'Load into XML Doc
                    Dim doc As XmlDocument = New XmlDocument()
                    ' The in-memory string is parsed first; the fallback runs only if that throws.
                    Try
                        doc.Load(New StringReader(SResponseXML))
                    Catch ex As Exception
                        'If there are special characters, the above code may throw an exception. So replace the names with valid string and retry
                        GetNewXMLFile(SResponseXML)
                        ' The fallback reads test_Db.XML under pfFolderPath after GetNewXMLFile
                        ' has been given the reply; the same path is deleted near the end of the
                        ' run. If this load also fails, the outer catch shows the message and
                        ' exits.
                        doc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                    End Try

                    ' Only VOUCHER elements directly under a TALLYMESSAGE are read; every other
                    ' message type in the export is skipped.
                    For Each aXMLNode In doc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/TALLYMESSAGE/VOUCHER")
                        'Initialise values for intermediary nodes
                        insDate = Nothing
                        ' Reset for every voucher, so a missing child node leaves Nothing rather
                        ' than the previous voucher's value.
                        insVchType = Nothing
                        insVchNo = Nothing
                        insLedName = Nothing
                        insGstNo = Nothing
                        Dim insDateFmt As String = Nothing

                        'Loading data into cells
                        Try
                            ' Each lookup has its own Try. When the child element is absent,
                            ' SelectSingleNode returns Nothing and the InnerText access throws, so
                            ' that field stays Nothing while the others are still read.
                            insDate = aXMLNode.SelectSingleNode("DATE").InnerText
                        Catch ex As Exception
                        End Try

                        Try
                            insVchType = aXMLNode.SelectSingleNode("VOUCHERTYPENAME").InnerText
                        Catch ex As Exception
                        End Try

                        Try
                            insVchNo = aXMLNode.SelectSingleNode("VOUCHERNUMBER").InnerText
                        Catch ex As Exception
                        End Try

                        Try
                            insLedName = aXMLNode.SelectSingleNode("PARTYLEDGERNAME").InnerText
                        Catch ex As Exception
                        End Try
                        Try

                            ' This holds only for a date of at least eight characters.
                            If insDate IsNot Nothing AndAlso insDate.Length >= 8 Then

                                ' DATE is read by position in a yyyyMMdd layout: characters 7–8
                                ' are the day, 5–6 the month and 1–4 the year. CDate throws if the
                                ' parts do not form a real date. Either way, the cell ends up with
                                ' the text built on the next line: day, then the name getMonthName
                                ' returns for the month digits, then year.
                                insDateFmt = CDate(insDate.Substring(6, 2) & "/" & insDate.Substring(4, 2) & "/" & insDate.Substring(0, 4))
                                insDateFmt = insDate.Substring(6, 2) & " " & getMonthName(insDate.Substring(4, 2)) & " " & insDate.Substring(0, 4)

                            End If
                        Catch ex As Exception
                            ' A date shorter than eight characters never reaches this block; it
                            ' leaves the date cell empty.
                            insDateFmt = insDate.Substring(6, 2) & " " & getMonthName(insDate.Substring(4, 2)) & " " & insDate.Substring(0, 4)

                        End Try


                        ' The voucher's first row is added here with its header cells; the first
                        ' ledger line found below fills this row's ledger and amount cells instead
                        ' of adding another row.
                        .Rows.Add()
                        ' Column map: 0 date, 1 ledger name, 2 voucher type, 3 voucher number, 4
                        ' amounts containing a minus sign, 5 other amounts, 6 party ledger name.
                        With .Rows(.RowCount - 1)
                            .Cells(0).Value = insDateFmt
                            .Cells(2).Value = insVchType
                            .Cells(3).Value = insVchNo
                            .Cells(6).Value = insLedName
                        End With
                        Dim nodeListLe As XmlNodeList = aXMLNode.SelectNodes("LEDGERENTRIES.LIST")

                        ' iInti counts ledger lines across all three lists of this voucher, not
                        ' per list, and decides whether a line fills the voucher's first row or
                        ' adds a new one. A voucher with two LEDGERENTRIES and one accounting
                        ' allocation gives three rows; a voucher with none keeps one row whose
                        ' cells 1, 4 and 5 are empty.
                        Dim iInti As Integer = 0


                        For Each aXMLNodeLedNames1 As XmlNode In nodeListLe
                            If iInti = 0 Then
                                Dim fldLedName1 As String = ""
                                Dim fldLedAmt1 As String = ""
                                ' Name and amount share one Try, so a line with no LEDGERNAME also
                                ' leaves its amount empty, while a missing AMOUNT leaves only the
                                ' amount empty.
                                Try
                                    fldLedName1 = aXMLNodeLedNames1.SelectSingleNode("LEDGERNAME").InnerText
                                    fldLedAmt1 = aXMLNodeLedNames1.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try
                                ' Cell 1 takes the line's own ledger name, which can differ from
                                ' the party ledger name in cell 6.
                                .Rows(.RowCount - 1).Cells(1).Value = fldLedName1
                                ' A minus sign anywhere in the amount sends it to cell 4 and
                                ' anything else to cell 5; an empty amount goes to cell 5 as an
                                ' empty string.
                                If fldLedAmt1.Contains("-") Then
                                    If fldLedAmt1.Contains("=") Then

                                        Dim vCrAmt As String = fldLedAmt1
                                        ' When the amount has an "=", only the text between the
                                        ' first "=" and the next one (or the end) is kept. "X = -₹
                                        ' 800.00" gives " -₹ 800.00", and removing "-₹ " leaves "
                                        ' 800.00"; the digit filter later strips the leading
                                        ' space.
                                        Dim strAr2() As String = vCrAmt.Split("=")
                                        Dim vCrAmt2 As String = strAr2(1)

                                        .Rows(.RowCount - 1).Cells(4).Value = vCrAmt2.Replace("-₹ ", "")
                                    Else
                                        ' Without an "=", only the minus signs are removed, so
                                        ' "-1500.00" becomes "1500.00".
                                        .Rows(.RowCount - 1).Cells(4).Value = fldLedAmt1.Replace("-", "")
                                    End If

                                Else
                                    If fldLedAmt1.Contains("=") Then

                                        Dim vCrAmt As String = fldLedAmt1
                                        Dim strAr2() As String = vCrAmt.Split("=")
                                        Dim vCrAmt2 As String = strAr2(1)

                                        ' This branch removes " ₹ " with a space on each side, so
                                        ' " ₹ 800.00" gives "800.00"; other layouts are left for
                                        ' the digit filter below.
                                        .Rows(.RowCount - 1).Cells(5).Value = vCrAmt2.Replace(" ₹ ", "")
                                    Else
                                        .Rows(.RowCount - 1).Cells(5).Value = fldLedAmt1
                                    End If

                                End If
                            Else
                                ' Each later line of the voucher gets a new row that repeats the
                                ' voucher's date, type, number and party, so every row carries the
                                ' full voucher header.
                                .Rows.Add()
                                .Rows(.RowCount - 1).Cells(0).Value = insDateFmt
                                .Rows(.RowCount - 1).Cells(2).Value = insVchType
                                .Rows(.RowCount - 1).Cells(3).Value = insVchNo
                                .Rows(.RowCount - 1).Cells(6).Value = insLedName
                                Dim fldLedName1 As String = ""
                                Dim fldLedAmt1 As String = ""
                                Try
                                    fldLedName1 = aXMLNodeLedNames1.SelectSingleNode("LEDGERNAME").InnerText
                                    fldLedAmt1 = aXMLNodeLedNames1.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try

                                .Rows(.RowCount - 1).Cells(1).Value = fldLedName1

                                ' Same sign and "=" handling as for the voucher's first line.
                                If fldLedAmt1.Contains("-") Then
                                    If fldLedAmt1.Contains("=") Then

                                        Dim vCrAmt As String = fldLedAmt1
                                        Dim strAr2() As String = vCrAmt.Split("=")
                                        Dim vCrAmt2 As String = strAr2(1)

                                        .Rows(.RowCount - 1).Cells(4).Value = vCrAmt2.Replace("-₹ ", "")
                                    Else
                                        .Rows(.RowCount - 1).Cells(4).Value = fldLedAmt1.Replace("-", "")
                                    End If

                                Else
                                    If fldLedAmt1.Contains("=") Then

                                        Dim vCrAmt As String = fldLedAmt1
                                        Dim strAr2() As String = vCrAmt.Split("=")
                                        Dim vCrAmt2 As String = strAr2(1)

                                        .Rows(.RowCount - 1).Cells(5).Value = vCrAmt2.Replace(" ₹ ", "")
                                    Else
                                        .Rows(.RowCount - 1).Cells(5).Value = fldLedAmt1
                                    End If

                                End If

                            End If
                            ' Counted after every line, whether or not its nodes were read, so an
                            ' unreadable first line still takes the voucher's first row.
                            iInti = iInti + 1
                        Next

                        ' ----------------------------------------------------
                        ' --- All Ledger Entries
                        ' ----------------------------------------------------
                        Try
                            ' An exception anywhere in this list abandons the rest of
                            ' ALLLEDGERENTRIES for this voucher, but the accounting allocations
                            ' below are still read.
                            Dim aleList As XmlNodeList = aXMLNode.SelectNodes("ALLLEDGERENTRIES.LIST")

                            For Each aXMLNodeAleName1 As XmlNode In aleList
                                ' iInti carries over from the LEDGERENTRIES loop, so this branch
                                ' fills the first row only when that list was empty.
                                If iInti = 0 Then
                                    Dim fldLedName1 As String = ""
                                    Dim fldLedAmt1 As String = ""
                                    Try
                                        fldLedName1 = aXMLNodeAleName1.SelectSingleNode("LEDGERNAME").InnerText
                                        fldLedAmt1 = aXMLNodeAleName1.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try
                                    .Rows(.RowCount - 1).Cells(1).Value = fldLedName1
                                    If fldLedAmt1.Contains("-") Then
                                        If fldLedAmt1.Contains("=") Then

                                            Dim vCrAmt As String = fldLedAmt1
                                            Dim strAr2() As String = vCrAmt.Split("=")
                                            Dim vCrAmt2 As String = strAr2(1)

                                            .Rows(.RowCount - 1).Cells(4).Value = vCrAmt2.Replace("-₹ ", "")
                                        Else
                                            .Rows(.RowCount - 1).Cells(4).Value = fldLedAmt1.Replace("-", "")
                                        End If

                                    Else
                                        If fldLedAmt1.Contains("=") Then

                                            Dim vCrAmt As String = fldLedAmt1
                                            Dim strAr2() As String = vCrAmt.Split("=")
                                            Dim vCrAmt2 As String = strAr2(1)

                                            .Rows(.RowCount - 1).Cells(5).Value = vCrAmt2.Replace(" ₹ ", "")
                                        Else
                                            .Rows(.RowCount - 1).Cells(5).Value = fldLedAmt1
                                        End If

                                    End If
                                Else
                                    .Rows.Add()
                                    .Rows(.RowCount - 1).Cells(0).Value = insDateFmt
                                    .Rows(.RowCount - 1).Cells(2).Value = insVchType
                                    .Rows(.RowCount - 1).Cells(3).Value = insVchNo
                                    .Rows(.RowCount - 1).Cells(6).Value = insLedName
                                    Dim fldLedName1 As String = ""
                                    Dim fldLedAmt1 As String = ""
                                    Try
                                        fldLedName1 = aXMLNodeAleName1.SelectSingleNode("LEDGERNAME").InnerText
                                        fldLedAmt1 = aXMLNodeAleName1.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try

                                    .Rows(.RowCount - 1).Cells(1).Value = fldLedName1

                                    If fldLedAmt1.Contains("-") Then
                                        If fldLedAmt1.Contains("=") Then

                                            Dim vCrAmt As String = fldLedAmt1
                                            Dim strAr2() As String = vCrAmt.Split("=")
                                            Dim vCrAmt2 As String = strAr2(1)

                                            .Rows(.RowCount - 1).Cells(4).Value = vCrAmt2.Replace("-₹ ", "")
                                        Else
                                            .Rows(.RowCount - 1).Cells(4).Value = fldLedAmt1.Replace("-", "")
                                        End If

                                    Else
                                        If fldLedAmt1.Contains("=") Then

                                            Dim vCrAmt As String = fldLedAmt1
                                            Dim strAr2() As String = vCrAmt.Split("=")
                                            Dim vCrAmt2 As String = strAr2(1)

                                            .Rows(.RowCount - 1).Cells(5).Value = vCrAmt2.Replace(" ₹ ", "")
                                        Else
                                            .Rows(.RowCount - 1).Cells(5).Value = fldLedAmt1
                                        End If

                                    End If

                                End If
                                iInti = iInti + 1
                            Next
                        Catch ex As Exception
                        End Try


                        ' Accounting allocations nested under inventory entries also count as
                        ' ledger lines; this path finds them under every ALLINVENTORYENTRIES.LIST
                        ' of the voucher.
                        Dim AcctgAllocNodeList As XmlNodeList = aXMLNode.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")

                        For Each aXMLNodeLedNames As XmlNode In AcctgAllocNodeList
                            ' As with the lists above, iInti is 0 here only when neither earlier
                            ' list gave a line.
                            If iInti = 0 Then
                                Dim fldLedName As String = ""
                                Dim fldLedAmt As String = ""
                                Try
                                    fldLedName = aXMLNodeLedNames.SelectSingleNode("LEDGERNAME").InnerText
                                    fldLedAmt = aXMLNodeLedNames.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try
                                .Rows(.RowCount - 1).Cells(1).Value = fldLedName
                                ' Same split by sign into cell 4 or cell 5, and the same "="
                                ' trimming, as for the ledger lists.
                                If fldLedAmt.Contains("-") Then
                                    If fldLedAmt.Contains("=") Then

                                        Dim vCrAmt As String = fldLedAmt
                                        Dim strAr2() As String = vCrAmt.Split("=")
                                        Dim vCrAmt2 As String = strAr2(1)

                                        .Rows(.RowCount - 1).Cells(4).Value = vCrAmt2.Replace("-₹ ", "")
                                    Else
                                        .Rows(.RowCount - 1).Cells(4).Value = fldLedAmt.Replace("-", "")
                                    End If

                                Else
                                    If fldLedAmt.Contains("=") Then

                                        Dim vCrAmt As String = fldLedAmt
                                        Dim strAr2() As String = vCrAmt.Split("=")
                                        Dim vCrAmt2 As String = strAr2(1)

                                        .Rows(.RowCount - 1).Cells(5).Value = vCrAmt2.Replace(" ₹ ", "")
                                    Else
                                        .Rows(.RowCount - 1).Cells(5).Value = fldLedAmt
                                    End If

                                End If
                            Else
                                ' The new row repeats the voucher header values exactly as the
                                ' other lists do.
                                .Rows.Add()
                                .Rows(.RowCount - 1).Cells(0).Value = insDateFmt
                                .Rows(.RowCount - 1).Cells(2).Value = insVchType
                                .Rows(.RowCount - 1).Cells(3).Value = insVchNo
                                .Rows(.RowCount - 1).Cells(6).Value = insLedName
                                Dim fldLedName As String = ""
                                Dim fldLedAmt As String = ""
                                Try
                                    fldLedName = aXMLNodeLedNames.SelectSingleNode("LEDGERNAME").InnerText
                                    fldLedAmt = aXMLNodeLedNames.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try

                                .Rows(.RowCount - 1).Cells(1).Value = fldLedName

                                If fldLedAmt.Contains("-") Then
                                    If fldLedAmt.Contains("=") Then

                                        Dim vCrAmt As String = fldLedAmt
                                        Dim strAr2() As String = vCrAmt.Split("=")
                                        Dim vCrAmt2 As String = strAr2(1)

                                        .Rows(.RowCount - 1).Cells(4).Value = vCrAmt2.Replace("-₹ ", "")
                                    Else
                                        .Rows(.RowCount - 1).Cells(4).Value = fldLedAmt.Replace("-", "")
                                    End If

                                Else
                                    If fldLedAmt.Contains("=") Then

                                        Dim vCrAmt As String = fldLedAmt
                                        Dim strAr2() As String = vCrAmt.Split("=")
                                        Dim vCrAmt2 As String = strAr2(1)

                                        .Rows(.RowCount - 1).Cells(5).Value = vCrAmt2.Replace(" ₹ ", "")
                                    Else
                                        .Rows(.RowCount - 1).Cells(5).Value = fldLedAmt
                                    End If

                                End If

                            End If
                            ' Counted here too, so every later allocation of the same voucher adds
                            ' its own row.
                            iInti = iInti + 1
                        Next
                    Next
                Catch ex As Exception
                    ' Rows already added before the failure stay in the grid; only the Finally
                    ' restores alerts.
                    EndProgressBar()
                    MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try
                'Replace Nos format

                Try
                    ' Both amount cells of every grid row are reduced to digits and dots, so
                    ' "1,500.00" becomes "1500.00" and " 800.00" becomes "800.00"; minus signs,
                    ' currency marks, commas and spaces all go.
                    Dim noRows As Integer = .Rows.Count - 1
                    For ioj As Integer = 0 To noRows
                        If .Rows(ioj).Cells(4).Value IsNot Nothing Then
                            .Rows(ioj).Cells(4).Value = .Rows(ioj).Cells(4).Value.ToString().Replace("-", "")
                            Dim InputValue As String = .Rows(ioj).Cells(4).Value
                            ' A comparison with Nothing is also true for an empty string, so empty
                            ' amounts skip the loop and are written back unchanged.
                            If InputValue <> Nothing Then
                                ' For Each walks the string as it was when the loop began, while
                                ' each Replace removes every copy of an unwanted character from
                                ' InputValue.
                                For Each C As Char In InputValue
                                    Select Case C
                                        Case ".", "0", "1", "2", "3", "4", "5", "6", "7", "8", "9"
                                        Case Else
                                            InputValue = InputValue.Replace(C, String.Empty)
                                    End Select
                                Next
                            End If
                            .Rows(ioj).Cells(4).Value = InputValue
                        End If
                        If .Rows(ioj).Cells(5).Value IsNot Nothing Then
                            Dim InputValue As String = .Rows(ioj).Cells(5).Value
                            If InputValue <> Nothing Then
                                For Each C As Char In InputValue
                                    Select Case C
                                        Case ".", "0", "1", "2", "3", "4", "5", "6", "7", "8", "9"
                                        Case Else
                                            InputValue = InputValue.Replace(C, String.Empty)
                                    End Select
                                Next
                            End If
                            .Rows(ioj).Cells(5).Value = InputValue
                        End If
                    Next
                Catch ex As Exception

                End Try

                ' This right alignment covers only the grid's two amount columns; the sheet is
                ' aligned separately below.
                .Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

                .Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

                ' If neither option is checked, gFName keeps whatever it held before, and that
                ' value still names the sheet.
                If Rb_Details.Checked = True Then
                    gFName = "PurchaseRegister_Details"
                End If

                If Rb_Summary.Checked = True Then
                    gFName = "PurchaseRegister_Summary"
                End If

                ' With no grid rows a new sheet is still added and named but nothing is written to
                ' it; the empty check near the end then marks it "No Records Found".
                If .RowCount = 0 Then

                    ' Worksheets.Add with only the After argument puts the new sheet right after
                    ' the active one and activates it, so every later ActiveSheet call works on
                    ' the new sheet.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                    Dim xmString As String = gFName
                    Dim xmNewString1 As String

                    Try
                        ' The name is "Vch_" followed by what ListOfSheetNames returns for gFName.
                        ' If naming throws, the sheet keeps the default name Excel gave it, and
                        ' GSTR2_SalesSht records whichever name the sheet ends up with.
                        xmNewString1 = ListOfSheetNames(xmString)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "Vch_" & xmNewString1
                    Catch ex As Exception

                    End Try

                    GSTR2_SalesSht = Globals.ThisAddIn.Application.ActiveSheet.Name
                Else

                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                    Dim xmString As String = gFName
                    Dim xmNewString1 As String
                    Try
                        xmNewString1 = ListOfSheetNames(xmString)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "Vch_" & xmNewString1

                    Catch ex As Exception

                    End Try
                    GSTR2_SalesSht = Globals.ThisAddIn.Application.ActiveSheet.Name
                    Try
                        ' Delimiters runs before any data is written, and any failure in it is
                        ' ignored.
                        Delimiters()
                    Catch ex As Exception

                    End Try


                    ' Row 1 gets the grid's header texts column by column, because the clipboard
                    ' copy below leaves the headers out.
                    For ij As Integer = 0 To .Columns.Count - 1
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, ij + 1) = .Columns(ij).HeaderText.ToString()
                    Next

                    Dim xlWorkSheet1 As Object = Globals.ThisAddIn.Application.ActiveSheet
                    Dim misValue As Object = System.Reflection.Missing.Value
                    With xlWorkSheet1
                        .Range("A1", misValue).EntireRow.Font.Bold = True

                        'Pasting to Excel
                        Dgv_Purchase.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText

                        ' Selecting every cell and copying its clipboard content as Unicode text
                        ' gives tab-separated rows, which paste into one sheet cell per grid cell.
                        Dgv_Purchase.SelectAll()
                        Dim dataObj As DataObject = TryCast(Dgv_Purchase.GetClipboardContent, DataObject)
                        Dim winClip As String = TryCast(dataObj.GetData(DataFormats.UnicodeText), String)
                        Clipboard.SetText(winClip, TextDataFormat.UnicodeText)
                        ' The target starts at A2, under the headers. Its last column letter comes
                        ' from ConvertToLetter on the grid's column count, and its last row is
                        ' RowCount + 1 because data starts one row down, so 10 grid rows end on
                        ' row 11.
                        .Range("A2:" & ConvertToLetter(Dgv_Purchase.ColumnCount) & Dgv_Purchase.RowCount + 1, misValue).Select()
                        .Paste()

                        Clipboard.Clear()
                    End With

                    'Formatting Excel sheet

                    releaseObject1(xlWorkSheet1)

                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                    'ALignment
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                    ' The whole used range is set to top-left first; the header row and the number
                    ' columns are overridden below, and the last setting applied to a column is
                    ' the one that remains.
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    ' Selecting row 2 before FreezePanes freezes everything above it, so the
                    ' header row stays in view.
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True



                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                    'Formating - Wrap Text + Align
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter

                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.font.bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                    ' After autofit, column widths are capped at 80, and each capped column wraps
                    ' its text so long ledger or party names still show in full.
                    For columni = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, columni + 1).entirecolumn.select

                        If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                            Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, columni + 1).entirecolumn.WrapText = True
                        End If

                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, columni + 1).select

                    Next

                    Try
                        ' Grid columns 4 and 5 land in Excel columns E and F, because grid indexes
                        ' start at 0 and sheet columns at 1; both get the Comma number style.
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").EntireColumn.Select
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    Catch ex As Exception

                    End Try

                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("F:F").EntireColumn.Select
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    Catch ex As Exception

                    End Try


                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Select()

                    'Providing Right Alignment for Numbers
                    Try
                        ' Columns A, D, E and F end up right-aligned, which replaces the left
                        ' alignment set on column A earlier.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                        Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                        Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight


                        Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                        Globals.ThisAddIn.Application.Cells(1, 1).select
                    Catch ex As Exception

                    End Try

                End If

                'Call to function to Freeze the Worksheet 
                FreezeHeaderRow()

                EndProgressBar()

                Globals.ThisAddIn.Application.Cells(1, 1).select
                Try
                    ' The temporary file is removed whether it came from this run's fallback or
                    ' was left by an earlier run; a failed delete is ignored.
                    If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") = True Then
                        System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                    End If
                Catch ex As Exception

                End Try

                Try
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    ' AutoFilter from A1 covers the block of filled cells around it, here the
                    ' header row and the pasted data.
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                Catch ex As Exception

                End Try
                Try
                    ' Both run after the data and filter are in place. A failure in either is
                    ' ignored, and a failure in HormoniseColName also skips
                    ' HormoniseWorksheetName.
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception

                End Try

                Try
                    ' And, not AndAlso, so all five cells are read. The sheet counts as empty only
                    ' when A2 through E2 are all empty, which covers the no-rows branch and also a
                    ' first grid row with nothing in those columns.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing _
                        And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing _
                        And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing _
                        And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing _
                        And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then


                        ' Clearing the whole sheet also removes the header row, leaving only the
                        ' note in A1.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents()
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()

                    End If
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).select()
            End With
        Catch ex As Exception
            ' Any failure not caught above, including Excel errors during pasting or formatting,
            ' ends up here with its message; the Finally then turns alerts and screen updating
            ' back on.
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Finally
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try

    End Sub

End Class
