' Requests purchase vouchers as XML through Response_TallyRequest, flattens them into one grid row
' per ledger line, can add each ledger's parent and primary group over ODBC, and writes the grid
' to a new Excel worksheet. PurchaseBasic does all of this in one long pass. It validates the
' dates, builds RequestXML, cleans and parses the reply, and fills DGV_Display_Vch. It then logs
' the run, pastes the grid after the active sheet, formats and prunes the columns, and can sort
' for trendlines. It shares state with the rest of the form class through fields such as
' RequestXML, gReSecFld, GFName, the ALg and ActivityLog fields and the trendline status strings.
' Excel alerts and screen updating are turned off at the start and turned back on at the normal
' end and in the outermost catch.
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.IO
Imports System.Data.Odbc
Imports System.Xml
Imports System.Text.RegularExpressions

Partial Public Class Frm_PurcReg_Basic
    Inherits System.Windows.Forms.Form

    Private Sub PurchaseBasic()

        ' The exits at the date check and at an empty reply leave both flags as set here. The
        ' other early exits restore only ScreenUpdating.
        Globals.ThisAddin.Application.DisplayAlerts = False
        Globals.ThisAddin.Application.ScreenUpdating = False

        Try
            ' Only the date parts are compared, so a range inside one day passes whatever the
            ' times are. An inverted range stops before the progress bar starts.
            If Dtp_StartDate_Vch.Value.Date > Dtp_EndDate_Vch.Value.Date Then
                MessageBox.Show("Check the Start and End Period dates.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            Else

            End If

            ' From here on, every path that leaves the method calls EndProgressBar first.
            Call STartProgressBar()

            Dim Response_PerformGateRequest As String = Nothing

            ' RequestXML is a shared field. It stays Nothing when neither request option is
            ' checked.
            RequestXML = Nothing
            Try
                ' The gateway variant sends no SVFROMDATE or SVTODATE, so the picked period is not
                ' part of that request. The custom variant below adds both.
                If Rb_TallyGateway_Vch.Checked Then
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
                ElseIf Rb_Custom_Vch.Checked Then
                    ' Dates are built from the integer Day, Month and Year with no zero padding,
                    ' so day 5 of month 3 is written as "5/3/" followed by the four-digit year.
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
                              "<SVFROMDATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Dtp_StartDate_Vch.Value.Day & "/" & Dtp_StartDate_Vch.Value.Month & "/" & Dtp_StartDate_Vch.Value.Year & "</SVFROMDATE>" & _
                              "<SVTODATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Dtp_EndDate_Vch.Value.Day & "/" & Dtp_EndDate_Vch.Value.Month & "/" & Dtp_EndDate_Vch.Value.Year & "</SVTODATE>" & _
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
                End If

                Try
                    ' The request text is kept in gReSecFld, which is copied to ALgReSecFld for
                    ' the activity log entry later on.
                    gReSecFld = RequestXML
                Catch ex As Exception

                End Try
                Response_PerformGateRequest = Nothing
                ' Any exception from building or sending the request falls to the catch below,
                ' which reports a connection error and ends the run.
                Response_PerformGateRequest = Response_TallyRequest()
                Try
                    ' Every '?' is removed from the reply before parsing. If the reply is Nothing,
                    ' Replace throws and the catch leaves it Nothing, so the check further down
                    ' ends the run.
                    Response_PerformGateRequest = Response_PerformGateRequest.Replace("?", "")
                Catch ex As Exception

                End Try

                Try
                    Call HttpReplace()
                Catch ex As Exception

                End Try

            Catch ex As Exception

                Call EndProgressBar()

                Globals.ThisAddin.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Exit Sub

            End Try

            Try
                ' HttpReplace runs again here, outside the request block, and its failures are
                ' ignored as above.
                Call HttpReplace()
            Catch ex As Exception

            End Try

            ' In Visual Basic, a string compared with = Nothing is also equal when it is empty. So
            ' a missing reply and an empty reply both end the run here, with no message.
            If Response_PerformGateRequest = Nothing Then
                Call EndProgressBar()
                Exit Sub
            End If

            Try
                Dim st As String = Response_PerformGateRequest
                ' Escaped line breaks and &quot; entities are removed as literal text before
                ' parsing, so they never reach InnerText. Quotation marks inside values are lost
                ' as well.
                Dim rgxPatFindSpace As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim newString As String = rgxPatFindSpace.Replace(st, "")
                Response_PerformGateRequest = newString
            Catch ex As Exception

            End Try

            Try
                Dim xmlDoc As New XmlDocument()
                ' With no resolver set, loading does not fetch any external DTD or entity that the
                ' reply may reference.
                xmlDoc.XmlResolver = Nothing
                ' If the reply does not parse, GetNewXMLFile is given the text and the document is
                ' loaded from test_Db.XML under pfFolderPath instead. A second failure falls to
                ' the catch after the grid fill, which shows the message and ends the run. That
                ' file is deleted after the sheet is built.
                Try
                    xmlDoc.Load(New StringReader(Response_PerformGateRequest))
                Catch ex As Exception

                    GetNewXMLFile(Response_PerformGateRequest)
                    xmlDoc.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")

                End Try
                Dim xList As XmlNodeList
                ' The XPath is absolute, so it is evaluated from the document root. A reply with
                ' no VOUCHER nodes adds no rows and leads to the "No Records" exit later.
                xList = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/TALLYMESSAGE/VOUCHER")

                ' Vouchers are handled in document order, and each one becomes one or more
                ' consecutive grid rows.
                For Each xx_node As XmlNode In xList

                    ' Every header field is declared fresh for each voucher, so a value from the
                    ' previous voucher never carries over.
                    Dim Dt As String = Nothing
                    Dim VchTyp As String = Nothing
                    Dim VchNum As String = Nothing
                    Dim LedgName As String = Nothing
                    Dim narration As String = Nothing
                    Dim LedgerGSTIN As String = Nothing
                    Dim GSTRegType As String = Nothing
                    Dim Statename As String = Nothing
                    Dim PlaceOfSupply As String = Nothing

                    ' SelectSingleNode returns Nothing for a missing child, and reading InnerText
                    ' then throws. Each Try swallows that, so the field stays Nothing and the
                    ' remaining fields are still read.
                    Try
                        Dt = xx_node.SelectSingleNode("DATE").InnerText
                    Catch ex As Exception

                    End Try

                    Try
                        VchTyp = xx_node.SelectSingleNode("VOUCHERTYPENAME").InnerText
                    Catch ex As Exception

                    End Try

                    Try
                        VchNum = xx_node.SelectSingleNode("VOUCHERNUMBER").InnerText
                    Catch ex As Exception

                    End Try

                    Try
                        LedgName = xx_node.SelectSingleNode("PARTYLEDGERNAME").InnerText
                    Catch ex As Exception

                    End Try

                    Try
                        narration = xx_node.SelectSingleNode("NARRATION").InnerText
                    Catch ex As Exception

                    End Try

                    Try
                        LedgerGSTIN = xx_node.SelectSingleNode("PARTYGSTIN").InnerText
                    Catch ex As Exception

                    End Try

                    Try
                        GSTRegType = xx_node.SelectSingleNode("GSTREGISTRATIONTYPE").InnerText
                    Catch ex As Exception

                    End Try

                    Try
                        Statename = xx_node.SelectSingleNode("STATENAME").InnerText
                    Catch ex As Exception

                    End Try

                    Try
                        PlaceOfSupply = xx_node.SelectSingleNode("PLACEOFSUPPLY").InnerText
                    Catch ex As Exception

                    End Try

                    Dim newDate As String = Nothing

                    Try
                        ' A missing or empty DATE skips this, and the date cell stays empty.
                        If Not Dt Is Nothing AndAlso Dt <> "" Then
                            ' DATE is read by position: characters 0-3 are the year, 4-5 the month
                            ' and 6-7 the day. The CDate result is replaced on the next line.
                            ' Whether CDate works or throws, newDate ends up as the day,
                            ' getMonthName's text for the month, and the year, separated by
                            ' spaces. A DATE shorter than eight characters throws again inside the
                            ' catch and ends in the grid fill's outer catch.
                            newDate = CDate(Dt.Substring(6, 2) & "/" & Dt.Substring(4, 2) & "/" & Dt.Substring(0, 4))

                            newDate = Dt.Substring(6, 2) & " " & getMonthName(Dt.Substring(4, 2)) & " " & Dt.Substring(0, 4)
                        End If
                    Catch ex As Exception
                        newDate = Dt.Substring(6, 2) & " " & getMonthName(Dt.Substring(4, 2)) & " " & Dt.Substring(0, 4)
                    End Try

                    ' Each voucher first gets one row holding its header fields. Column 0 is the
                    ' date, 2 the type, 3 the number, 6 the party, 7 the narration, and 10 to 13
                    ' hold GSTIN, registration type, state and place of supply. Columns 1, 4 and 5
                    ' wait for the first ledger line, and 8 and 9 wait for the ODBC lookup.
                    DGV_Display_Vch.Rows.Add()
                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(0).Value = newDate
                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(2).Value = VchTyp
                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(3).Value = VchNum
                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(6).Value = LedgName
                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(7).Value = narration
                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(10).Value = LedgerGSTIN
                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(11).Value = GSTRegType
                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(12).Value = Statename
                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(13).Value = PlaceOfSupply

                    Dim xList1 As XmlNodeList
                    xList1 = xx_node.SelectNodes("LEDGERENTRIES.LIST")

                    ' i counts ledger lines across all three lists of this voucher:
                    ' LEDGERENTRIES.LIST, ALLLEDGERENTRIES.LIST and the inventory
                    ' ACCOUNTINGALLOCATIONS.LIST. Only the very first line found fills the header
                    ' row, and each later line adds a new row. A voucher with no lines keeps a
                    ' single row with empty ledger and amounts.
                    Dim i As Integer = 0

                    For Each xx_node2 As XmlNode In xList1
                        ' i is 0 only for the voucher's first line, which writes into the row
                        ' added above instead of adding one.
                        If i = 0 Then
                            Dim ldgername As String = ""
                            Dim amt As String = ""
                            ' If LEDGERNAME is missing, both values stay empty because the AMOUNT
                            ' read is skipped. If only AMOUNT is missing, the name is kept and the
                            ' amount is empty.
                            Try
                                ldgername = xx_node2.SelectSingleNode("LEDGERNAME").InnerText
                                amt = xx_node2.SelectSingleNode("AMOUNT").InnerText
                            Catch ex As Exception

                            End Try
                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(1).Value = ldgername
                            ' Amount text containing '-' goes to column 4, and any other text goes
                            ' to column 5; an empty amount lands in column 5 as empty text. For
                            ' "-1250.00", column 4 gets "1250.00". For "1250.00", column 5 gets it
                            ' unchanged.
                            If amt.Contains("-") Then
                                If amt.Contains("=") Then
                                    ' When an '=' is present, only the text between the first and
                                    ' second '=' (or the end) is kept, with the "-₹ " prefix
                                    ' removed. Characters other than digits and '.' are stripped
                                    ' again after the grid is filled.
                                    Dim PartAmt As String() = amt.Split("="c)
                                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(4).Value = PartAmt(1).Replace("-₹ ", "")
                                Else
                                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(4).Value = amt.Replace("-", "")
                                End If
                            Else
                                If amt.Contains("=") Then
                                    Dim PartAmt As String() = amt.Split("="c)
                                    ' The other column is handled the same way, except that " ₹ "
                                    ' is removed together with its spaces.
                                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(5).Value = PartAmt(1).Replace(" ₹ ", "")
                                Else
                                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(5).Value = amt
                                End If

                            End If
                        Else
                            ' Each later line adds a fresh row and copies the voucher's header
                            ' values into it, so every row can be filtered and sorted on its own.
                            DGV_Display_Vch.Rows.Add()
                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(0).Value = newDate
                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(2).Value = VchTyp
                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(3).Value = VchNum
                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(6).Value = LedgName
                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(7).Value = narration
                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(10).Value = LedgerGSTIN
                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(11).Value = GSTRegType
                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(12).Value = Statename
                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(13).Value = PlaceOfSupply


                            Dim ldgername As String = ""
                            Dim amt As String = ""
                            Try
                                ldgername = xx_node2.SelectSingleNode("LEDGERNAME").InnerText
                                amt = xx_node2.SelectSingleNode("AMOUNT").InnerText
                            Catch ex As Exception

                            End Try
                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(1).Value = ldgername
                            If amt.Contains("-") Then
                                If amt.Contains("=") Then
                                    Dim PartAmt As String() = amt.Split("="c)
                                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(4).Value = PartAmt(1).Replace("-₹ ", "")
                                Else
                                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(4).Value = amt.Replace("-", "")
                                End If
                            Else
                                If amt.Contains("=") Then
                                    Dim PartAmt As String() = amt.Split("="c)
                                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(5).Value = PartAmt(1).Replace(" ₹ ", "")
                                Else
                                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(5).Value = amt
                                End If
                            End If


                        End If

                        i = i + 1
                    Next

                    ' A failure in this block stops the rest of this voucher's
                    ' ALLLEDGERENTRIES.LIST lines only. The inventory allocations below are still
                    ' read.
                    Try
                        Dim xList2 As XmlNodeList
                        xList2 = xx_node.SelectNodes("ALLLEDGERENTRIES.LIST")

                        For Each xx_node3 As XmlNode In xList2
                            ' i was not reset after the first list, so this branch reuses the
                            ' header row only when the voucher had no LEDGERENTRIES.LIST lines.
                            If i = 0 Then
                                Dim ldgername As String = ""
                                Dim amt As String = ""
                                Try
                                    ldgername = xx_node3.SelectSingleNode("LEDGERNAME").InnerText
                                    amt = xx_node3.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try
                                DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(1).Value = ldgername
                                If amt.Contains("-") Then
                                    If amt.Contains("=") Then
                                        Dim PartAmt As String() = amt.Split("="c)
                                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(4).Value = PartAmt(1).Replace("-₹ ", "")
                                    Else
                                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(4).Value = amt.Replace("-", "")
                                    End If
                                Else
                                    If amt.Contains("=") Then
                                        Dim PartAmt As String() = amt.Split("="c)
                                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(5).Value = PartAmt(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(5).Value = amt
                                    End If

                                End If
                            Else
                                DGV_Display_Vch.Rows.Add()
                                DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(0).Value = newDate
                                DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(2).Value = VchTyp
                                DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(3).Value = VchNum
                                DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(6).Value = LedgName
                                DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(7).Value = narration
                                DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(10).Value = LedgerGSTIN
                                DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(11).Value = GSTRegType
                                DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(12).Value = Statename
                                DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(13).Value = PlaceOfSupply

                                Dim ldgername As String = ""
                                Dim amt As String = ""
                                Try
                                    ldgername = xx_node3.SelectSingleNode("LEDGERNAME").InnerText
                                    amt = xx_node3.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try
                                DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(1).Value = ldgername
                                If amt.Contains("-") Then
                                    If amt.Contains("=") Then
                                        Dim PartAmt As String() = amt.Split("="c)
                                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(4).Value = PartAmt(1).Replace("-₹ ", "")
                                    Else
                                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(4).Value = amt.Replace("-", "")
                                    End If
                                Else
                                    If amt.Contains("=") Then
                                        Dim PartAmt As String() = amt.Split("="c)
                                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(5).Value = PartAmt(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(5).Value = amt
                                    End If
                                End If
                            End If

                            i = i + 1
                        Next

                    Catch ex As Exception

                    End Try


                    Dim xListInvc As XmlNodeList
                    ' Ledger lines nested under inventory entries are read through their
                    ' ACCOUNTINGALLOCATIONS.LIST children. i still carries the count from both
                    ' lists above.
                    xListInvc = xx_node.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                    For Each xx_nodeINvc As XmlNode In xListInvc

                        ' This branch reaches the header row only when neither earlier list had
                        ' any line.
                        If i = 0 Then
                            Dim ldgername As String = ""
                            Dim amt As String = ""
                            Try
                                ldgername = xx_nodeINvc.SelectSingleNode("LEDGERNAME").InnerText
                                amt = xx_nodeINvc.SelectSingleNode("AMOUNT").InnerText
                            Catch ex As Exception

                            End Try

                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(1).Value = ldgername
                            If amt.Contains("-") Then
                                If amt.Contains("=") Then
                                    Dim PartAmt As String() = amt.Split("="c)
                                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(4).Value = PartAmt(1).Replace("-₹ ", "")
                                Else
                                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(4).Value = amt.Replace("-", "")
                                End If
                            Else
                                If amt.Contains("=") Then
                                    Dim PartAmt As String() = amt.Split("="c)
                                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(5).Value = PartAmt(1).Replace(" ₹ ", "")
                                Else
                                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(5).Value = amt
                                End If

                            End If
                        Else
                            DGV_Display_Vch.Rows.Add()
                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(0).Value = newDate
                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(2).Value = VchTyp
                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(3).Value = VchNum
                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(6).Value = LedgName
                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(7).Value = narration
                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(10).Value = LedgerGSTIN
                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(11).Value = GSTRegType
                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(12).Value = Statename
                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(13).Value = PlaceOfSupply


                            Dim ldgername As String = ""
                            Dim amt As String = ""
                            Try
                                ldgername = xx_nodeINvc.SelectSingleNode("LEDGERNAME").InnerText
                                amt = xx_nodeINvc.SelectSingleNode("AMOUNT").InnerText
                            Catch ex As Exception

                            End Try
                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(1).Value = ldgername
                            If amt.Contains("-") Then
                                If amt.Contains("=") Then
                                    Dim PartAmt As String() = amt.Split("="c)
                                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(4).Value = PartAmt(1).Replace("-₹ ", "")
                                Else
                                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(4).Value = amt.Replace("-", "")
                                End If
                            Else
                                If amt.Contains("=") Then
                                    Dim PartAmt As String() = amt.Split("="c)
                                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(5).Value = PartAmt(1).Replace(" ₹ ", "")
                                Else
                                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(5).Value = amt
                                End If
                            End If

                        End If

                        i = i + 1


                    Next


                Next

            Catch ex As Exception

                ' Any failure while loading or walking the XML ends the run here. Rows already
                ' added stay in the grid, but no sheet is produced.
                Call EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Globals.ThisAddin.Application.ScreenUpdating = True
                Exit Sub

            End Try

            ' Either lookup option triggers a single query that lists every ledger with its parent
            ' and primary group.
            If Chk_Trans_Parent_Vch.Checked Or Chk_Trans_PriGrp_Vch.Checked Then
                Try
                    Dim Odbccon As New OdbcConnection
                    Dim dt As New DataTable
                    Try
                        ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN
                        ' is chosen to match the bitness of the host process.
                        If IntPtr.Size = 4 Then
                            Odbccon = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                        ElseIf IntPtr.Size = 8 Then
                            Odbccon = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                        End If
                    Catch ex As Exception

                    End Try
                    Dim SqlQuery As String = ""
                    ' Columns come back in select order: row(0) is the name, row(1) the parent and
                    ' row(2) the primary group.
                    SqlQuery = ("Select $Name,$Parent,$_PrimaryGroup from ListofAllLedgers")
                    ' Open runs before the Try, so only a connection that opened successfully is
                    ' paired with the Close in Finally.
                    Odbccon.Open()
                    Dim Da As New OdbcDataAdapter(SqlQuery, Odbccon)

                    Try
                        ' Finally closes the connection even when Fill throws. The exception then
                        ' reaches the catch below.
                        Da.Fill(dt)
                    Finally
                        Odbccon.Close()
                    End Try

                    For Each row As DataRow In dt.Rows
                        ' Every ledger row is compared with every grid row, so the work grows with
                        ' ledgers times grid rows. Every matching grid row is filled, not just the
                        ' first, and a later ledger whose name matches ignoring case overwrites an
                        ' earlier one.
                        For i = 0 To DGV_Display_Vch.RowCount - 1

                            ' Grid ledger names are matched to $Name without regard to case. Grid
                            ' rows with no matching ledger keep Parent and PrimaryGroup empty. Any
                            ' ODBC failure is shown, leaving both columns empty.
                            If LCase(row(0)) = LCase(DGV_Display_Vch.Rows(i).Cells(1).Value) Then
                                DGV_Display_Vch.Rows(i).Cells(8).Value = row(1)
                                DGV_Display_Vch.Rows(i).Cells(9).Value = row(2)
                            End If
                        Next
                    Next
                Catch ex As Exception
                    MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Try

            End If

            Try
                ' Amount cells are reduced to digits and '.' only, so "1,250.00" becomes
                ' "1250.00". After this loop both amount columns hold text.
                For i = 0 To DGV_Display_Vch.Rows.Count - 1
                    ' Column 4 loses its '-' signs first, although the character filter below
                    ' would remove them anyway.
                    If DGV_Display_Vch.Rows(i).Cells(4).Value IsNot Nothing Then
                        DGV_Display_Vch.Rows(i).Cells(4).Value = DGV_Display_Vch.Rows(i).Cells(4).Value.ToString().Replace("-", "")
                        Dim result As String = DGV_Display_Vch.Rows(i).Cells(4).Value
                        If result <> Nothing Then
                            For Each C As Char In result
                                Select Case C
                                    Case "."C, "0"C, "1"C, "2"C, "3"C, "4"C, "5"C, "6"C, "7"C, "8"C, "9"C
                                        'These characters are OK
                                    Case Else
                                        'Remove the character from the string
                                        result = result.Replace(C, String.Empty)
                                End Select
                            Next
                        End If

                        DGV_Display_Vch.Rows(i).Cells(4).Value = result

                    End If

                    If DGV_Display_Vch.Rows(i).Cells(5).Value IsNot Nothing Then
                        ' The cell value is converted to String here. An empty string compares
                        ' equal to Nothing and skips the filter.
                        Dim result As String = DGV_Display_Vch.Rows(i).Cells(5).Value
                        If result <> Nothing Then
                            For Each C As Char In result
                                Select Case C
                                    Case "."C, "0"C, "1"C, "2"C, "3"C, "4"C, "5"C, "6"C, "7"C, "8"C, "9"C
                                        'These characters are OK
                                    Case Else
                                        'Remove the character from the string
                                        result = result.Replace(C, String.Empty)
                                End Select
                            Next
                        End If

                        DGV_Display_Vch.Rows(i).Cells(5).Value = result

                    End If
                Next
            Catch ex As Exception

            End Try


            ' This right alignment applies only to the on-screen grid; the sheet's alignment is
            ' set separately after the paste.
            DGV_Display_Vch.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_Display_Vch.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            ' GFName names the function for the activity log and is the base for the new sheet's
            ' name. If neither option is checked, it keeps whatever value it already had.
            If Rb_Details_Vch.Checked Then
                GFName = "PurchaseRegister_Details"
            End If

            If Rb_Summary_Vch.Checked Then
                GFName = "PurchaseRegister_Summary"

            End If
            ' Activity logging runs before the empty-grid check, so a run that finds no records is
            ' still logged. Any failure in this block is ignored.
            Try
                Try
                    Call GetCompanyName()
                Catch ex As Exception

                End Try
                ' The ALg fields are all set just before TCAAT_AddTo_Table(1) is called.
                ALgReActualFuncName = GFName
                ALgReFirstFld = gReFirstFld
                ALgReSecFld = gReSecFld

                Try
                    ' Each workbook or sheet detail is read in its own Try, so if there is no
                    ' active workbook only that field is left unset.
                    ActivityLogWrkBkName = Globals.ThisAddin.Application.ActiveWorkbook.Name
                Catch ex As Exception

                End Try
                Try
                    ActivityLogWrkShtName = Globals.ThisAddin.Application.ActiveSheet.Name
                Catch ex As Exception

                End Try
                Try
                    ActivityLogFilePath = Globals.ThisAddin.Application.ActiveWorkbook.FullName
                Catch ex As Exception

                End Try
                ALgReintFld = "Purchase - Vouchers"

                Call TCAAT_AddTo_Table(1)

            Catch ex As Exception

            End Try

            ' An empty grid closes the form without adding a sheet.
            If DGV_Display_Vch.RowCount = 0 Then
                Call EndProgressBar()
                MessageBox.Show("No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.Close()
                Globals.ThisAddin.Application.ScreenUpdating = True
                Exit Sub
            End If

            Dim oSheet As Object
            ' Passing the active sheet as the After argument places the new sheet right after it.
            ' The new sheet becomes the active sheet used by everything below.
            oSheet = Globals.ThisAddin.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddin.Application.ActiveWorkbook.Sheets(Globals.ThisAddin.Application.ActiveSheet.name))

            Dim sFN As String

            sFN = GFName

            Try
                Dim newSheetName As String
                ' If ListOfSheetNames or the rename fails, the sheet keeps the name Excel gave it.
                newSheetName = ListOfSheetNames(sFN)
                Globals.ThisAddin.Application.ActiveSheet.Name = newSheetName
            Catch

            End Try

            Try
                Call Delimiters()

            Catch ex As Exception

            End Try
            ' Row 1 gets one header text per grid column, so sheet column n+1 holds grid column n.
            ' Column E holds grid column 4 and column F holds grid column 5.
            For i = 0 To DGV_Display_Vch.Columns.Count - 1
                Globals.ThisAddin.Application.ActiveSheet.cells(1, i + 1) = DGV_Display_Vch.Columns(i).HeaderText.ToString()
            Next

            Dim xlWorkSheet As Object = Globals.ThisAddin.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value

            With xlWorkSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True

                ' Headers are left out of the copy because row 1 already holds them. The grid's
                ' clipboard text is tab-separated, so pasting at A2 spreads it over the columns.
                ' The user's clipboard content is replaced during this and cleared afterwards.
                DGV_Display_Vch.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_Display_Vch.SelectAll()
                'Copy to the clipboard.
                Dim dataInClipboard As String = TryCast(DGV_Display_Vch.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(dataInClipboard, TextDataFormat.UnicodeText)

                ' The target runs from A2 to the ColumnCount letter on row RowCount + 1. With 50
                ' grid rows, the last pasted row is 51.
                .Range("A2:" & ConvertToLetter(DGV_Display_Vch.ColumnCount) & DGV_Display_Vch.RowCount + 1, misValue).Select()
                .Paste()
            End With
            ' xlWorkSheet is released here; later steps reach the same sheet again through
            ' ActiveSheet.
            Clipboard.Clear()
            releaseObject1(xlWorkSheet)

            Globals.ThisAddin.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddin.Application.ActiveSheet.columns.autofit
            Globals.ThisAddin.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddin.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

            Globals.ThisAddin.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

            Globals.ThisAddin.Application.ActiveSheet.Rows(2).Select
            ' Selecting row 2 before setting FreezePanes freezes the rows above it, so the header
            ' row stays visible.
            Globals.ThisAddin.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddin.Application.ActiveSheet.cells(1, 1).select
            Globals.ThisAddin.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddin.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddin.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddin.Application.ActiveSheet.columns.autofit
            Dim c1 As Object

            ' Any column wider than 80 after AutoFit is capped at 80 and wrapped, so long
            ' narrations do not stretch the sheet.
            For c1 = 0 To Globals.ThisAddin.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddin.Application.ActiveSheet.cells(1, c1 + 1).entirecolumn.select
                If Globals.ThisAddin.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddin.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddin.Application.ActiveSheet.cells(1, c1 + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddin.Application.ActiveSheet.cells(1, c1 + 1).select
            Next

            Try
                ' Columns E and F hold the two amount columns and get the Comma number style.
                Globals.ThisAddin.Application.ActiveSheet.Columns("E:E").EntireColumn.Select
                Globals.ThisAddin.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddin.Application.ActiveSheet.Columns("F:F").EntireColumn.Select
                Globals.ThisAddin.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try


            Globals.ThisAddin.Application.ActiveSheet.cells(1, 1).select

            Try
                ' Columns A, D, E and F are right-aligned, which overrides the left alignment set
                ' for the used range above.
                Globals.ThisAddin.Application.ActiveSheet.Range("A2").Select
                Globals.ThisAddin.Application.Selection.entirecolumn.select
                Globals.ThisAddin.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddin.Application.Cells(1, 4).entirecolumn.select
                Globals.ThisAddin.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddin.Application.Cells(1, 5).entirecolumn.select
                Globals.ThisAddin.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddin.Application.Cells(1, 6).entirecolumn.select
                Globals.ThisAddin.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddin.Application.Cells(1, 1).select
            Catch ex As Exception

            End Try

            Call FreezeHeaderRow()

            Call EndProgressBar()
            If Rb_Details_Vch.Checked Then
            ElseIf Rb_Summary_Vch.Checked Then
                Try
                    ' In Summary mode, every row whose column F cell is blank is deleted, so only
                    ' rows with a grid column 5 amount remain. SpecialCells raises an error when
                    ' there are no blanks, and that error is ignored.
                    Globals.ThisAddin.Application.ActiveSheet.Columns("F").SpecialCells(Excel.XlCellType.xlCellTypeBlanks).EntireRow.Delete
                Catch ex As Exception

                End Try
            End If

            Try

                ' ScreenUpdating is turned off again before the column deletions, which select and
                ' delete columns one at a time.
                Globals.ThisAddin.Application.ActiveSheet.Cells.Select
                Globals.ThisAddin.Application.ScreenUpdating = False
                ' Columns are checked from 15 down to 1 so that deleting one does not shift a
                ' column still to be checked. Each unchecked option removes the column whose row-1
                ' header exactly equals the compared text.
                Dim i = 15

                Do While i >= 1
                    If Chk_Trans_PriGrp_Vch.Checked = False Then
                        If Globals.ThisAddin.Application.ActiveSheet.Cells(1, i).Value = "PrimaryGroup" Then
                            Globals.ThisAddin.Application.ActiveSheet.Columns(i).Select
                            Globals.ThisAddin.Application.Selection.Delete
                        End If
                    End If

                    If Chk_Trans_Parent_Vch.Checked = False Then
                        If Globals.ThisAddin.Application.ActiveSheet.Cells(1, i).Value = "Parent" Then
                            Globals.ThisAddin.Application.ActiveSheet.Columns(i).Select
                            Globals.ThisAddin.Application.Selection.Delete
                        End If
                    End If

                    If Chk_Narration_Vch.Checked = False Then
                        If Globals.ThisAddin.Application.ActiveSheet.Cells(1, i).Value = "Narration" Then
                            Globals.ThisAddin.Application.ActiveSheet.Columns(i).Select
                            Globals.ThisAddin.Application.Selection.Delete
                        End If
                    End If

                    If Chk_PartyLedgerName_Vch.Checked = False Then
                        If Globals.ThisAddin.Application.ActiveSheet.Cells(1, i).Value = "PartyName" Then
                            Globals.ThisAddin.Application.ActiveSheet.Columns(i).Select
                            Globals.ThisAddin.Application.Selection.Delete
                        End If
                    End If

                    If Chk_PartyGSTIN_Vch.Checked = False Then
                        If Globals.ThisAddin.Application.ActiveSheet.Cells(1, i).Value = "PartyGSTIN" Then
                            Globals.ThisAddin.Application.ActiveSheet.Columns(i).Select
                            Globals.ThisAddin.Application.Selection.Delete
                        End If
                    End If

                    If Chk_GSTRegType_Vch.Checked = False Then
                        If Globals.ThisAddin.Application.ActiveSheet.Cells(1, i).Value = "GST_Registration_Type" Then
                            Globals.ThisAddin.Application.ActiveSheet.Columns(i).Select
                            Globals.ThisAddin.Application.Selection.Delete
                        End If
                    End If

                    If Chk_StateName_Vch.Checked = False Then
                        If Globals.ThisAddin.Application.ActiveSheet.Cells(1, i).Value = "State" Then
                            Globals.ThisAddin.Application.ActiveSheet.Columns(i).Select
                            Globals.ThisAddin.Application.Selection.Delete
                        End If
                    End If

                    If Chk_PlaceofSupply_Vch.Checked = False Then
                        If Globals.ThisAddin.Application.ActiveSheet.Cells(1, i).Value = "Place_of_Supply" Then
                            Globals.ThisAddin.Application.ActiveSheet.Columns(i).Select
                            Globals.ThisAddin.Application.Selection.Delete
                        End If
                    End If

                    i = i - 1
                Loop
            Catch ex As Exception

            End Try

            Globals.ThisAddin.Application.Cells(1, 1).select

            Try
                ' Removes the fallback file the load step may have read, whether or not it was
                ' used in this run.
                Dim fpath As String = pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML"
                If File.Exists(fpath) Then
                    File.Delete(fpath)
                End If
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddin.Application.Range("A1").Select()
                ' AutoFilter on A1 applies to the contiguous data block and treats row 1 as the
                ' headers.
                Globals.ThisAddin.Application.Selection.AutoFilter
            Catch ex As Exception

            End Try

            Try
                ' HormoniseColName and HormoniseWorksheetName run after filtering and column
                ' pruning, so they see the final columns.
                Call HormoniseColName()

                Call HormoniseWorksheetName()
            Catch ex As Exception

            End Try

            Try
                ' If the first five cells of row 2 are all empty, for example after the Summary
                ' deletion removed every data row, the whole sheet is cleared and only a notice is
                ' left in A1.
                If Globals.ThisAddin.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddin.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddin.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddin.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddin.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                    Globals.ThisAddin.Application.ActiveSheet.Range("A1:XFD1048576").Select
                    Globals.ThisAddin.Application.Selection.ClearContents
                    Globals.ThisAddin.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddin.Application.ActiveSheet.Columns.Autofit

                End If
            Catch ex As Exception

            End Try

            ' The workbook is saved before the trendline sort, with alerts off so that no prompt
            ' appears.
            If Chk_Trendlines_Vch.Checked = True Then
                Globals.ThisAddin.Application.DisplayAlerts = False
                Globals.ThisAddin.Application.ActiveWorkbook.Save()

                Dim TLSheetName As String = Nothing
                TLSheetName = Globals.ThisAddin.Application.ActiveSheet.Name
                Dim lastRow As Integer = 0
                lastRow = Globals.ThisAddin.Application.ActiveSheet.UsedRange.Rows.Count
                Dim TLRange As String = ""
                TLRange = Globals.ThisAddin.Application.ActiveSheet.UsedRange.Address
                ' UsedRange.Address gives the corner cells joined by ':'. The part after ':' is
                ' passed to REMOVEALPHA, and the result is joined with lastRow to form the end
                ' cell of the sort range that starts at A2.
                Dim TLRange1() As String = TLRange.Split(":"c)
                Dim TLRange2 As String = ""
                TLRange2 = TLRange1(1)
                TLRange2 = REMOVEALPHA(TLRange2)

                Try
                    Globals.ThisAddin.Application.ActiveSheet.Range("A2").Select
                    Globals.ThisAddin.Application.ActiveSheet.Range("A2:" & TLRange2 & lastRow & "").Select
                    Globals.ThisAddin.Application.ActiveWorkbook.Worksheets(TLSheetName & "").Sort.SortFields.Clear()
                    ' Data rows are sorted first by column B, the ledger name, and then by column
                    ' A, the date.
                    Globals.ThisAddin.Application.ActiveWorkbook.Worksheets(TLSheetName & "").Sort.SortFields.Add(Key:=Globals.ThisAddin.Application.ActiveSheet.Range("B2:B" & lastRow), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
                    Globals.ThisAddin.Application.ActiveWorkbook.Worksheets(TLSheetName & "").Sort.SortFields.Add(Key:=Globals.ThisAddin.Application.ActiveSheet.Range("A2:A" & lastRow), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
                    With Globals.ThisAddin.Application.ActiveWorkbook.Worksheets(TLSheetName & "").Sort
                        .SetRange(Globals.ThisAddin.Application.ActiveSheet.Range("A2:" & TLRange2 & lastRow))
                        ' xlGuess lets Excel decide whether the first row of the range is a
                        ' header.
                        .Header = Excel.XlYesNoGuess.xlGuess
                        .MatchCase = False
                        .Orientation = Excel.Constants.xlBoth
                        .SortMethod = Excel.XlSortMethod.xlPinYin
                        .Apply()
                    End With
                    Globals.ThisAddin.Application.ActiveSheet.Range("A2").Select
                Catch ex As Exception
                End Try
            End If
            Try
                ' TL_DeleteColumn runs and TCAAT_TrendlineStatus is set to "True" whether or not
                ' trendlines were requested. DB_TrendLines and the parent and primary group step
                ' run only when trendlines were requested.
                Call TL_DeleteColumn()
                TCAAT_TrendlineStatus = "True"
                If Chk_Trendlines_Vch.Checked = True Then
                    Try
                        Call DB_TrendLines()
                        TrendLine_SheetName = Globals.ThisAddin.Application.ActiveSheet.Name
                        ' Both status fields are compared as text, so only the exact string "True"
                        ' triggers Add_ParentAndPrimaryGroup.
                        If DB_Trendline_ParentStatus = "True" Or DB_Trendline_PrimaryGroupStatus = "True" Then
                            Call Add_ParentAndPrimaryGroup()
                        End If
                    Catch ex As Exception
                    End Try
                End If

            Catch ex As Exception

            End Try

            Globals.ThisAddin.Application.ActiveSheet.cells(1, 1).select

            ' The form closes before alerts and screen updating are turned back on.
            Me.Close()

            Globals.ThisAddin.Application.DisplayAlerts = True
            Globals.ThisAddin.Application.ScreenUpdating = True

        Catch ex As Exception
            ' The outer catch restores both Excel flags and reports the message. Any step without
            ' its own Try, such as the sheet add or the paste, ends up here.
            Call EndProgressBar()

            Globals.ThisAddin.Application.DisplayAlerts = True
            Globals.ThisAddin.Application.ScreenUpdating = True

            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Call EndProgressBar()

            Globals.ThisAddin.Application.DisplayAlerts = True
            Globals.ThisAddin.Application.ScreenUpdating = True

        End Try
    End Sub

End Class
