' Builds one month's purchase register on a new Excel worksheet. It asks the accounting server for
' purchase vouchers between Month_StartDate and Month_EndDate as XML, cleans the reply and
' flattens each voucher into DGV_DisplayMonthWise, with one row per ledger or
' accounting-allocation entry. When either Parent option is ticked, it fills parent and primary
' group from an ODBC ledger query. It then reduces amounts to digits and dots, picks the sheet
' name from MonthName and the Details/Summary choice, pastes the grid through the clipboard,
' formats it and removes the optional columns whose checkboxes are clear. Month_StartDate,
' Month_EndDate and MonthName are read from form state, so the caller must set them before
' calling.
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Xml
Imports System.Data.Odbc
Imports Microsoft.Office.Interop


Partial Public Class Frm_PurcReg_Basic
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs from the progress bar start to the Excel output in one pass. Any exception not caught
    ''' by an inner block lands in the outer Catch, which ends the progress bar and shows the
    ''' message.
    ''' </summary>
    Private Sub PurchaseVouchers_MonthlyReports()

        ' Excel alerts and screen repainting are switched off first, so the many Select, Delete
        ' and Paste calls below run without prompts or flicker.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' The grid is unbound before Rows.Clear, because a DataGridView throws
        ' InvalidOperationException when rows are cleared while a DataSource is set. Rows added by
        ' hand below need an unbound grid.
        DGV_DisplayMonthWise.DataSource = Nothing
        DGV_DisplayMonthWise.Rows.Clear()

        Try
            Call STartProgressBar()

            ' response stays Nothing if the request throws, which the Nothing test further down
            ' relies on.
            Dim response As String = Nothing
            ' RequestXML is cleared and rebuilt before Response_TallyRequest is called. That
            ' method takes no arguments, so the request text is passed only through this field.
            RequestXML = Nothing

            Try

                ' The envelope asks for a data export of the "Purchase Vouchers" report in XML,
                ' limited to the dates in Month_StartDate and Month_EndDate. Each date is placed
                ' inside literal double quotes within the SVFROMDATE and SVTODATE elements.
                RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Purchase Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=""Date"">""" & Month_StartDate & """</SVFROMDATE><SVTODATE TYPE=""Date"">""" & Month_EndDate & """</SVTODATE></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Purchase Vouchers"" ISMODIFY=""Yes""></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"

                response = Nothing
                response = Response_TallyRequest()

                Try
                    ' Every "?" is stripped from the reply. The empty Catch absorbs the
                    ' NullReferenceException raised when response is Nothing, so that case reaches
                    ' the Nothing test below instead of failing here.
                    response = response.Replace("?", "")
                Catch ex As Exception
                End Try

                Try
                    HttpReplace()
                Catch ex As Exception
                End Try

            Catch ex As Exception
                ' A failure while building or sending the request ends the method here. The
                ' progress bar is closed and screen updating restored before the message, and no
                ' sheet is created.
                Call EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception
            End Try

            ' In Visual Basic, comparing a String with = Nothing is also true for an empty string.
            ' Both a missing reply and an empty reply therefore stop the method here, without a
            ' message.
            If response = Nothing Then
                Call EndProgressBar()
                Exit Sub
            End If

            Try
                ' Runs after the "?" removal and before XML loading, so the parser sees text
                ' without the encoded line breaks and quotes.
                Dim text As String = response
                ' Encoded CR/LF and &quot; are removed before parsing. "Line1&#13;&#10;Line2"
                ' becomes "Line1Line2", and any double quote inside a name or narration is dropped
                ' rather than decoded.
                Dim myRegex As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim newtext As String = myRegex.Replace(text, "")
                response = newtext
            Catch ex As Exception
            End Try

            Try
                ' Parsing runs inside its own Try. Any failure from here to the end of the voucher
                ' loop shows a warning and exits before anything is written to Excel.
                Dim doc1 As New XmlDocument()
                Try
                    ' The reply is parsed from memory first. A string the parser rejects falls
                    ' through to the file-based load below.
                    doc1.Load(New StringReader(response))
                Catch ex As Exception
                    ' The fallback relies on GetNewXMLFile(response) leaving a loadable file at
                    ' pfFolderPath\WINCER\T_CAAT\test_Db.XML. The same file is deleted after a
                    ' successful export. If this second Load also throws, the outer Catch reports
                    ' it.
                    Call GetNewXMLFile(response)
                    doc1.Load(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try

                ' The absolute XPath only matches VOUCHER elements directly under
                ' ENVELOPE/BODY/DATA/TALLYMESSAGE. Vouchers nested anywhere else produce no rows.
                Dim nodesSM As XmlNodeList = doc1.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/TALLYMESSAGE/VOUCHER")

                ' Each voucher yields one row for its header fields. Every ledger or allocation
                ' entry after the first adds another row that repeats the same header fields.
                For Each noSM As XmlNode In nodesSM

                    Dim strDate As String = Nothing
                    Dim strVoucherTypeNameMaster As String = Nothing
                    Dim strVoucherNumberMaster As String = Nothing
                    Dim strPartyLedgerNameMaster As String = Nothing
                    Dim strNarrationMaster As String = Nothing
                    Dim strPartyGSTIN As String = Nothing
                    Dim strGSTRegistrationType As String = Nothing
                    Dim strStateName As String = Nothing
                    Dim strPlaceOfSupply As String = Nothing

                    ' Each header field is read in its own Try. When an element is missing,
                    ' SelectSingleNode returns Nothing and .InnerText throws. Only that field
                    ' stays Nothing, and the other fields are still read.
                    Try
                        strDate = noSM.SelectSingleNode("DATE").InnerText
                    Catch ex As Exception
                    End Try

                    Try
                        strVoucherTypeNameMaster = noSM.SelectSingleNode("VOUCHERTYPENAME").InnerText
                    Catch ex As Exception
                    End Try

                    Try
                        strVoucherNumberMaster = noSM.SelectSingleNode("VOUCHERNUMBER").InnerText
                    Catch ex As Exception
                    End Try

                    Try
                        strPartyLedgerNameMaster = noSM.SelectSingleNode("PARTYLEDGERNAME").InnerText
                    Catch ex As Exception
                    End Try

                    Try
                        strNarrationMaster = noSM.SelectSingleNode("NARRATION").InnerText
                    Catch ex As Exception
                    End Try

                    Try
                        strPartyGSTIN = noSM.SelectSingleNode("PARTYGSTIN").InnerText
                    Catch ex As Exception
                    End Try

                    Try
                        strGSTRegistrationType = noSM.SelectSingleNode("GSTREGISTRATIONTYPE").InnerText
                    Catch ex As Exception
                    End Try

                    Try
                        strStateName = noSM.SelectSingleNode("STATENAME").InnerText
                    Catch ex As Exception
                    End Try

                    Try
                        strPlaceOfSupply = noSM.SelectSingleNode("PLACEOFSUPPLY").InnerText
                    Catch ex As Exception
                    End Try

                    ' Stays Nothing when DATE is missing or too short, so column 0 is then left
                    ' empty for every row of this voucher.
                    Dim strDate_MMYYYY As String = Nothing
                    Try
                        ' The test is false when no DATE element was read or DATE is shorter than
                        ' eight characters.
                        ' DATE is taken apart as yyyyMMdd.
                        If strDate IsNot Nothing AndAlso strDate.Length >= 8 Then
                            strDate_MMYYYY = CDate(strDate.Substring(6, 2) & "/" & strDate.Substring(4, 2) & "/" & strDate.Substring(0, 4))
                            ' The display form is day, month name from getMonthName, then year,
                            ' separated by single spaces. Substring(6,2) is the day,
                            ' Substring(4,2) the two-digit month and Substring(0,4) the year. The
                            ' string from the line before is overwritten.
                            strDate_MMYYYY = strDate.Substring(6, 2) & " " & getMonthName(strDate.Substring(4, 2)) & " " & strDate.Substring(0, 4)
                        End If
                    Catch ex As Exception
                        strDate_MMYYYY = strDate.Substring(6, 2) & " " & getMonthName(strDate.Substring(4, 2)) & " " & strDate.Substring(0, 4)
                    End Try

                    ' Rows.Add appends at the end, so RowCount - 1 addresses the new row. Column
                    ' layout: 0 date, 2 voucher type, 3 voucher number, 6 party, 7 narration, 10
                    ' to 13 GSTIN, registration type, state and place of supply. Columns 1, 4 and
                    ' 5 come from ledger entries, and 8 and 9 from the ODBC lookup.
                    DGV_DisplayMonthWise.Rows.Add()
                    DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(0).Value = strDate_MMYYYY
                    DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(2).Value = strVoucherTypeNameMaster
                    DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(3).Value = strVoucherNumberMaster
                    DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(6).Value = strPartyLedgerNameMaster
                    DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(7).Value = strNarrationMaster
                    DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(10).Value = strPartyGSTIN
                    DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(11).Value = strGSTRegistrationType
                    DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(12).Value = strStateName
                    DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(13).Value = strPlaceOfSupply

                    ' Only LEDGERENTRIES.LIST elements that are direct children of the voucher are
                    ' matched.
                    Dim ledgerNodeSM As XmlNodeList = noSM.SelectNodes("LEDGERENTRIES.LIST")
                    ' A single counter is shared by all three entry loops of this voucher. Only
                    ' the very first entry found, in whichever list, writes into the row just
                    ' added. Every later entry, even in another list, adds its own row.
                    Dim TransNameCount_Primary As Integer = 0
                    For Each nodeChild2SM As XmlNode In ledgerNodeSM
                        ' The first entry completes the voucher's header row instead of adding a
                        ' new one. A voucher with no entries at all keeps one row with columns 1,
                        ' 4 and 5 empty.
                        If TransNameCount_Primary = 0 Then
                            Dim strLEDGERNAME As String = ""
                            Dim strAmount As String = ""
                            ' Both values are read in one Try. If LEDGERNAME is missing, AMOUNT is
                            ' not read either, and strAmount stays "". An empty amount has no "-",
                            ' so it goes to column 5 as "".
                            Try
                                strLEDGERNAME = nodeChild2SM.SelectSingleNode("LEDGERNAME").InnerText
                                strAmount = nodeChild2SM.SelectSingleNode("AMOUNT").InnerText
                            Catch ex As Exception
                            End Try

                            DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(1).Value = strLEDGERNAME


                            ' The sign decides the column: amounts containing "-" go to column 4
                            ' with the minus removed, all others to column 5. For example,
                            ' "-1500.00" puts "1500.00" in column 4, and "1500.00" puts "1500.00"
                            ' in column 5.
                            If strAmount.Contains("-") Then
                                If strAmount.Contains("=") Then
                                    ' With "=", only the text after the first "=" is kept, then
                                    ' the rupee prefix is removed. For example, "x=-₹ 200" splits
                                    ' to "-₹ 200" and becomes "200". The clean-up pass further
                                    ' down strips anything else that is not a digit or dot.
                                    Dim NewData() As String = strAmount.Split("=")
                                    DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = NewData(1).Replace("-₹ ", "")
                                Else
                                    DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = strAmount.Replace("-", "")
                                End If

                            Else
                                If strAmount.Contains("=") Then
                                    Dim NewData() As String = strAmount.Split("=")

                                    ' The non-negative branch removes " ₹ " with a space on both
                                    ' sides. A prefix without the leading space stays here and is
                                    ' removed later by the digit-only clean-up.
                                    DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = NewData(1).Replace(" ₹ ", "")
                                Else
                                    DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = strAmount
                                End If
                            End If
                        Else
                            ' Later entries get a fresh row that repeats every header field. Each
                            ' row then stands on its own when the sheet is filtered or rows are
                            ' deleted in Summary mode.
                            DGV_DisplayMonthWise.Rows.Add()
                            DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(0).Value = strDate_MMYYYY
                            DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(2).Value = strVoucherTypeNameMaster
                            DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(3).Value = strVoucherNumberMaster
                            DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(6).Value = strPartyLedgerNameMaster
                            DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(7).Value = strNarrationMaster
                            DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(10).Value = strPartyGSTIN
                            DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(11).Value = strGSTRegistrationType
                            DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(12).Value = strStateName
                            DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(13).Value = strPlaceOfSupply

                            Dim strLEDGERNAME As String = ""
                            Dim strAmount As String = ""
                            Try
                                strLEDGERNAME = nodeChild2SM.SelectSingleNode("LEDGERNAME").InnerText
                                strAmount = nodeChild2SM.SelectSingleNode("AMOUNT").InnerText
                            Catch ex As Exception
                            End Try

                            DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(1).Value = strLEDGERNAME


                            If strAmount.Contains("-") Then
                                If strAmount.Contains("=") Then
                                    Dim NewData() As String = strAmount.Split("=")
                                    DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = NewData(1).Replace("-₹ ", "")
                                Else
                                    DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = strAmount.Replace("-", "")
                                End If

                            Else
                                If strAmount.Contains("=") Then
                                    Dim NewData() As String = strAmount.Split("=")

                                    DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = NewData(1).Replace(" ₹ ", "")
                                Else
                                    DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = strAmount
                                End If

                            End If
                        End If
                        ' Incremented for every entry, including the first, so the next entry in
                        ' any of the three lists takes the new-row branch.
                        TransNameCount_Primary = TransNameCount_Primary + 1
                    Next

                    Try
                        ' ALLLEDGERENTRIES.LIST entries continue the same counter. If
                        ' LEDGERENTRIES.LIST already had entries, every entry here adds a new row
                        ' rather than filling the header row.
                        Dim listofAllLedgers As XmlNodeList = noSM.SelectNodes("ALLLEDGERENTRIES.LIST")

                        ' Same first-entry and new-row handling as the LEDGERENTRIES loop above,
                        ' with the same sign and "=" rules for columns 4 and 5.
                        For Each nodeChild2SM As XmlNode In listofAllLedgers
                            If TransNameCount_Primary = 0 Then
                                Dim strLEDGERNAME As String = ""
                                Dim strAmount As String = ""
                                Try
                                    strLEDGERNAME = nodeChild2SM.SelectSingleNode("LEDGERNAME").InnerText
                                    strAmount = nodeChild2SM.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try

                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(1).Value = strLEDGERNAME


                                If strAmount.Contains("-") Then
                                    If strAmount.Contains("=") Then
                                        Dim NewData() As String = strAmount.Split("=")
                                        DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = NewData(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = strAmount.Replace("-", "")
                                    End If

                                Else
                                    If strAmount.Contains("=") Then
                                        Dim NewData() As String = strAmount.Split("=")

                                        DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = NewData(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = strAmount
                                    End If
                                End If
                            Else
                                ' A later entry from this list gets its own row with the voucher's
                                ' header fields copied in, exactly as in the first loop.
                                DGV_DisplayMonthWise.Rows.Add()
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(0).Value = strDate_MMYYYY
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(2).Value = strVoucherTypeNameMaster
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(3).Value = strVoucherNumberMaster
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(6).Value = strPartyLedgerNameMaster
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(7).Value = strNarrationMaster
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(10).Value = strPartyGSTIN
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(11).Value = strGSTRegistrationType
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(12).Value = strStateName
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(13).Value = strPlaceOfSupply
                                Dim strLEDGERNAME As String = ""
                                Dim strAmount As String = ""
                                Try
                                    strLEDGERNAME = nodeChild2SM.SelectSingleNode("LEDGERNAME").InnerText
                                    strAmount = nodeChild2SM.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try

                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(1).Value = strLEDGERNAME


                                If strAmount.Contains("-") Then
                                    If strAmount.Contains("=") Then
                                        Dim NewData() As String = strAmount.Split("=")
                                        DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = NewData(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = strAmount.Replace("-", "")
                                    End If

                                Else
                                    If strAmount.Contains("=") Then
                                        Dim NewData() As String = strAmount.Split("=")

                                        DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = NewData(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = strAmount
                                    End If
                                End If
                            End If
                            ' Shares the counter with the other two loops of this voucher.
                            TransNameCount_Primary = TransNameCount_Primary + 1
                        Next

                    Catch ex As Exception
                    End Try

                    ' An error anywhere in this list is swallowed, so the voucher loop goes on
                    ' with the next voucher. Rows already added for this voucher are kept.
                    Try


                        ' The path matches accounting allocations nested inside each inventory
                        ' entry, so an item-based voucher still gets ledger rows. They follow the
                        ' same counter and column rules as the two lists above.
                        Dim listofAllLedgers As XmlNodeList = noSM.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")

                        ' Same first-entry and new-row handling as the two ledger loops, with the
                        ' same sign and "=" rules for columns 4 and 5.
                        For Each nodeChild2SM As XmlNode In listofAllLedgers
                            If TransNameCount_Primary = 0 Then
                                Dim strLEDGERNAME As String = ""
                                Dim strAmount As String = ""
                                Try
                                    strLEDGERNAME = nodeChild2SM.SelectSingleNode("LEDGERNAME").InnerText
                                    strAmount = nodeChild2SM.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try

                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(1).Value = strLEDGERNAME


                                If strAmount.Contains("-") Then
                                    If strAmount.Contains("=") Then
                                        Dim NewData() As String = strAmount.Split("=")
                                        DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = NewData(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = strAmount.Replace("-", "")
                                    End If

                                Else
                                    If strAmount.Contains("=") Then
                                        Dim NewData() As String = strAmount.Split("=")

                                        DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = NewData(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = strAmount
                                    End If
                                End If
                            Else
                                ' A later allocation gets a full row with the header fields
                                ' repeated, just as in the ledger loops.
                                DGV_DisplayMonthWise.Rows.Add()
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(0).Value = strDate_MMYYYY
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(2).Value = strVoucherTypeNameMaster
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(3).Value = strVoucherNumberMaster
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(6).Value = strPartyLedgerNameMaster
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(7).Value = strNarrationMaster
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(10).Value = strPartyGSTIN
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(11).Value = strGSTRegistrationType
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(12).Value = strStateName
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(13).Value = strPlaceOfSupply
                                Dim strLEDGERNAME As String = ""
                                Dim strAmount As String = ""
                                Try
                                    strLEDGERNAME = nodeChild2SM.SelectSingleNode("LEDGERNAME").InnerText
                                    strAmount = nodeChild2SM.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try

                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(1).Value = strLEDGERNAME


                                If strAmount.Contains("-") Then
                                    If strAmount.Contains("=") Then
                                        Dim NewData() As String = strAmount.Split("=")
                                        DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = NewData(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = strAmount.Replace("-", "")
                                    End If

                                Else
                                    If strAmount.Contains("=") Then
                                        Dim NewData() As String = strAmount.Split("=")

                                        DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = NewData(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = strAmount
                                    End If
                                End If
                            End If
                            ' Shared with the two ledger loops, so the first entry across all
                            ' three lists fills the header row.
                            TransNameCount_Primary = TransNameCount_Primary + 1
                        Next

                    Catch ex As Exception
                    End Try

                Next

            Catch ex As Exception
                ' Any parsing or voucher-loop failure ends the method before anything is written
                ' to Excel. Rows already added stay in the grid until the next run clears them.
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            ' The ledger query runs only when Parent or PrimaryGroup output is wanted. Otherwise
            ' columns 8 and 9 stay empty and are removed from the sheet later.
            If Chk_MW_Trans_Parent.Checked = True Or Chk_MW_Trans_PriGrp.Checked = True Then
                Try
                    Dim BritConnCope_Ledger As New OdbcConnection
                    Dim dataTable_Ledger As New DataTable
                    Try
                        ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, which
                        ' selects the matching DSN. For any other size, the default connection
                        ' stays without a connection string and Open fails into the Catch further
                        ' down.
                        If IntPtr.Size = 4 Then
                            BritConnCope_Ledger = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                        ElseIf IntPtr.Size = 8 Then
                            BritConnCope_Ledger = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                        End If
                    Catch ex As Exception
                    End Try

                    Dim strSQLQuery_Ledger As String
                    strSQLQuery_Ledger = ""
                    ' Result columns by index: 0 ledger name, 1 parent, 2 primary group. The
                    ' matching loop below reads them by position.
                    strSQLQuery_Ledger = "Select $Name,$Parent,$_PrimaryGroup from ListofAllLedgers"

                    ' Any ODBC failure here is shown. Columns 8 and 9 stay empty and the rest of
                    ' the report proceeds.
                    Try
                        BritConnCope_Ledger.Open()

                        Dim dataAdapter_Ledger As New OdbcDataAdapter(strSQLQuery_Ledger, BritConnCope_Ledger)
                        dataAdapter_Ledger.Fill(dataTable_Ledger)
                    Finally
                        ' Finally closes and disposes the connection whether or not Open or Fill
                        ' threw. An exception still propagates to the Catch that shows it.
                        BritConnCope_Ledger.Close()
                        BritConnCope_Ledger.Dispose()
                    End Try

                    ' Every ledger row is compared with every grid row, so the cost grows with
                    ' ledgers times rows. The grid is not indexed.
                    For Each dataRow_Ledger As DataRow In dataTable_Ledger.Rows
                        For index As Integer = 0 To DGV_DisplayMonthWise.RowCount - 1
                            ' The match is case-insensitive on the ledger name in column 1. Every
                            ' grid row with that ledger gets columns 8 and 9. If two ledgers
                            ' differ only in case, the later one in the result wins.
                            If LCase(dataRow_Ledger(0)) = LCase(DGV_DisplayMonthWise.Rows(index).Cells(1).Value) Then
                                DGV_DisplayMonthWise.Rows(index).Cells(8).Value = dataRow_Ledger(1)
                                DGV_DisplayMonthWise.Rows(index).Cells(9).Value = dataRow_Ledger(2)
                            End If
                        Next
                    Next

                Catch ex As Exception
                    MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Try
            End If

            'Removing the "-" from Numeric Data
            Try
                ' Runs after the ODBC step and before the Excel paste, so the sheet receives plain
                ' numbers. For example, "1,500.00" becomes "1500.00", and any minus, currency sign
                ' or space is removed.
                For index As Integer = 0 To DGV_DisplayMonthWise.Rows.Count - 1
                    If DGV_DisplayMonthWise.Rows(index).Cells(4).Value IsNot Nothing Then
                        DGV_DisplayMonthWise.Rows(index).Cells(4).Value = DGV_DisplayMonthWise.Rows(index).Cells(4).Value.ToString.Replace("-", "")
                        ' The For Each runs over the original string, while each Replace removes
                        ' every occurrence of that character from the working copy. For example,
                        ' "₹ 12,000" drops "₹", " " and "," in turn to leave "12000".
                        Dim amount1 As String = DGV_DisplayMonthWise.Rows(index).Cells(4).Value
                        If amount1 <> Nothing Then
                            For Each c As Char In amount1
                                Select Case c
                                    Case "0", "1", "2", "3", "4", "5", "6", "7", "8", "9", "."c
                                        'do nothing
                                    Case Else
                                        amount1 = amount1.Replace(c, String.Empty)
                                End Select
                            Next
                        End If
                        DGV_DisplayMonthWise.Rows(index).Cells(4).Value = amount1
                    End If
                    If DGV_DisplayMonthWise.Rows(index).Cells(5).Value IsNot Nothing Then
                        ' Column 5 gets the same digits-and-dot filter. A leading minus would be
                        ' removed here too, although the sign branches above never send "-" to
                        ' this column.
                        Dim amount2 As String = DGV_DisplayMonthWise.Rows(index).Cells(5).Value
                        If amount2 <> Nothing Then
                            For Each c As Char In amount2
                                Select Case c
                                    Case "0", "1", "2", "3", "4", "5", "6", "7", "8", "9", "."c
                                        'do nothing
                                    Case Else
                                        amount2 = amount2.Replace(c, String.Empty)
                                End Select
                            Next
                        End If
                        DGV_DisplayMonthWise.Rows(index).Cells(5).Value = amount2
                    End If
                Next
            Catch ex As Exception
            End Try

            ' Right-aligns the two amount columns in the grid. The sheet gets its own alignment
            ' after the paste.
            DGV_DisplayMonthWise.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_DisplayMonthWise.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            ' Maps MonthName and the Details/Summary choice to a key such as "PurcReg_Det_April".
            ' If MonthName matches none of these, or neither option is checked, GFName keeps
            ' whatever value it had before.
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


            ' An empty grid still gets its own sheet, so every selected month appears in the
            ' workbook.
            If DGV_DisplayMonthWise.RowCount = 0 Then

                'Writing in Excel File
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                ' The key is looked up in GlobalVariable1.ListOfSheetNames. If the lookup or
                ' rename throws, the sheet keeps Excel's default name and is not added to
                ' Ary_SelectedMonthNames.
                Dim sheetName = GlobalVariable1.GFName
                Try
                    Dim sheetName2 = GlobalVariable1.ListOfSheetNames(sheetName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = sheetName2
                    Ary_SelectedMonthNames.Add(sheetName2)
                Catch
                End Try

                Try
                    ' Clears the whole sheet range before writing the single "No Records Found"
                    ' cell.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception
                End Try

                Call EndProgressBar()
                Exit Sub

            ElseIf DGV_DisplayMonthWise.RowCount > 0 Then

                'Writing in Excel File
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                ' Same naming step as the empty case. A failure leaves the default sheet name and
                ' skips Ary_SelectedMonthNames.
                Dim sheetName = GlobalVariable1.GFName
                Try
                    Dim sheetName2 = GlobalVariable1.ListOfSheetNames(sheetName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = sheetName2
                    Ary_SelectedMonthNames.Add(sheetName2)
                Catch
                End Try

                Try
                    Call Delimiters()
                Catch ex As Exception
                End Try

                Dim i As Integer
                ' Headers are written from the grid's HeaderText into row 1. Grid index i goes to
                ' sheet column i + 1, so grid column 4 lands in column E. The column removal
                ' further down matches these exact header strings.
                For i = 0 To DGV_DisplayMonthWise.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = DGV_DisplayMonthWise.Columns(i).HeaderText.ToString
                Next

                Dim xlsheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim misValue As Object = System.Reflection.Missing.Value
                With xlsheet
                    .Range("A1", misValue).EntireRow.Font.Bold = True
                    ' The grid is copied as tab-separated Unicode text without headers, so the
                    ' paste fills row 2 onward beneath the headers written above. The text
                    ' replaces whatever was on the Windows clipboard.
                    DGV_DisplayMonthWise.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    DGV_DisplayMonthWise.SelectAll()

                    Dim str As String = _
                        TryCast(DGV_DisplayMonthWise.GetClipboardContent().GetData(DataFormats.UnicodeText), String)

                    Clipboard.SetText(str, TextDataFormat.UnicodeText)

                    ' The target spans ColumnCount columns and RowCount + 1 rows, because row 1
                    ' holds the headers. For 14 columns and 30 grid rows, it runs from A2 to the
                    ' letter ConvertToLetter gives for 14, row 31.
                    .Range("A2:" & ConvertToLetter(DGV_DisplayMonthWise.ColumnCount) & DGV_DisplayMonthWise.RowCount + 1, misValue).Select()
                    .Paste()
                    Clipboard.Clear()
                End With

                releaseObject1(xlsheet)
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Dim j1 As Object
                ' After autofit, any column wider than 80 is capped at 80 and set to wrap text, so
                ' long narrations wrap instead of widening the sheet.
                For j1 = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, j1 + 1).entirecolumn.select
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, j1 + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, j1 + 1).select
                Next

                ' Sheet columns E and F are grid columns 4 and 5, the amounts, so they get the
                ' Comma number style.
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.Style = ("Comma")
                Catch ex As Exception
                End Try

                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("F:F").EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.Style = ("Comma")
                Catch ex As Exception
                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Try
                    ' Right-aligns sheet columns A, D, E and F, which are the date, voucher number
                    ' and the two amount columns.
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
                Call FreezeHeaderRow()

                ' Details keeps every row. Summary deletes each row whose column E is blank, so
                ' only entries with a column-4 amount remain. SpecialCells throws when there are
                ' no blanks, and the Catch ignores that.
                If Rb_MW_Details.Checked = True Then
                ElseIf Rb_MW_Summary.Checked = True Then
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("E").SpecialCells(Excel.XlCellType.xlCellTypeBlanks).EntireRow.Delete()
                    Catch ex As Exception
                    End Try
                End If

                ' This runs after the Summary deletion, so column E still holds the amounts when
                ' that step reads it.
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    ' Columns are scanned right to left from 25. Deleting a column shifts only the
                    ' columns to its right, which are already checked, so no header is skipped.
                    Dim columns_ As Integer = 25

                    Do While columns_ >= 1
                        If Chk_MW_Trans_PriGrp.Checked = False Then
                            ' Each optional column is found by its header text in row 1 and
                            ' deleted when its checkbox is clear. A column whose header text
                            ' differs from these strings is never removed.
                            If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, columns_).Value = "PrimaryGroup" Then
                                Globals.ThisAddIn.Application.ActiveSheet.Columns(columns_).Select()
                                Globals.ThisAddIn.Application.Selection.Delete()
                            End If
                        End If

                        If Chk_MW_Trans_Parent.Checked = False Then
                            If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, columns_).Value = "Parent" Then
                                Globals.ThisAddIn.Application.ActiveSheet.Columns(columns_).Select()
                                Globals.ThisAddIn.Application.Selection.Delete()
                            End If
                        End If

                        If Chk_MW_Narration.Checked = False Then
                            If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, columns_).Value = "Narration" Then
                                Globals.ThisAddIn.Application.ActiveSheet.Columns(columns_).Select()
                                Globals.ThisAddIn.Application.Selection.Delete()
                            End If
                        End If

                        If Chk_MW_PartyLedgerName.Checked = False Then
                            If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, columns_).Value = "PartyName" Then
                                Globals.ThisAddIn.Application.ActiveSheet.Columns(columns_).Select()
                                Globals.ThisAddIn.Application.Selection.Delete()
                            End If
                        End If

                        If Chk_MW_PartyGSTIN.Checked = False Then
                            If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, columns_).Value = "PartyGSTIN" Then
                                Globals.ThisAddIn.Application.ActiveSheet.Columns(columns_).Select()
                                Globals.ThisAddIn.Application.Selection.Delete()
                            End If
                        End If

                        If Chk_MW_GSTRegType.Checked = False Then
                            If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, columns_).Value = "GST_Registration_Type" Then
                                Globals.ThisAddIn.Application.ActiveSheet.Columns(columns_).Select()
                                Globals.ThisAddIn.Application.Selection.Delete()
                            End If
                        End If

                        If Chk_MW_StateName.Checked = False Then
                            If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, columns_).Value = "State" Then
                                Globals.ThisAddIn.Application.ActiveSheet.Columns(columns_).Select()
                                Globals.ThisAddIn.Application.Selection.Delete()
                            End If
                        End If

                        If Chk_MW_PlaceofSupply.Checked = False Then
                            If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, columns_).Value = "Place_of_Supply" Then
                                Globals.ThisAddIn.Application.ActiveSheet.Columns(columns_).Select()
                                Globals.ThisAddIn.Application.Selection.Delete()
                            End If
                        End If

                        columns_ = columns_ - 1
                    Loop

                Catch ex As Exception
                End Try

                Globals.ThisAddIn.Application.Cells(1, 1).select

                Call EndProgressBar()

                Try
                    ' Removes the fallback XML file that GetNewXMLFile may have written, so a
                    ' later run cannot load a stale copy.
                    If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") = True Then
                        System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                    End If
                Catch ex As Exception
                End Try

                Try
                    ' Turns on AutoFilter from A1 over the header row and data.
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                Catch ex As Exception
                End Try

                Try
                    ' Both calls share one Try. If HormoniseColName throws, HormoniseWorksheetName
                    ' is skipped.
                    Call HormoniseColName()
                    Call HormoniseWorksheetName()
                Catch ex As Exception

                End Try

                ''Exclude Additional Message Windows Popping-up in Tally
                Try
                    ' If the first five cells of row 2 are all empty after the deletions, the
                    ' sheet is cleared and replaced with "No Records Found". A Summary run that
                    ' removed every row ends the same way as an empty grid.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents()
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    End If
                Catch ex As Exception
                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            End If

        Catch ex As Exception

            ' Reached for any exception not handled inside. The progress bar is closed and the
            ' message shown.
            Call EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Call EndProgressBar()

        End Try

    End Sub

End Class
