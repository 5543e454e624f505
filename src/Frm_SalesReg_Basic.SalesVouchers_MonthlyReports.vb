' Builds one month's sales register. It asks Tally for the Sales Vouchers report between
' Month_StartDate and Month_EndDate, flattens each voucher into DGV_DisplayMonthWise with one row
' per ledger line, and then copies that grid into a new Excel worksheet. The steps run in a fixed
' order: request and text cleanup, parsing into the grid, an optional Parent and PrimaryGroup
' lookup through Tally ODBC, amount cleanup, sheet naming from MonthName and the Details or
' Summary choice, clipboard paste and formatting, and finally removal of columns whose check boxes
' are cleared. The grid is the only hand-off between the parsing half and the Excel half, so a
' grid column index used in one half must match the sheet column used in the other. Most steps
' swallow their own exceptions, so a failed step usually leaves blank cells instead of stopping
' the report.
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports System.Xml
Imports System.Data.Odbc
Imports System.IO
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Win32.TaskScheduler
Imports PRISAREX

Partial Public Class Frm_SalesReg_Basic
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes no arguments. The period comes from Month_StartDate and Month_EndDate, the sheet name
    ''' from MonthName plus Rb_MW_Details or Rb_MW_Summary, and the kept columns from the Chk_MW_
    ''' boxes. Each call rebuilds the grid and adds one new worksheet after the active one, unless
    ''' it returns earlier because the Tally request failed, the response was empty or XML parsing
    ''' failed.
    ''' </summary>
    Private Sub SalesVouchers_MonthlyReports()
        ' Both switches stay off for the whole run. Only the two error returns for the Tally
        ' connection and for parsing set ScreenUpdating back to True, and the success path turns
        ' it off again before the column-removal loop.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' The DataSource is detached before Rows.Clear because WinForms refuses to clear the rows
        ' of a data-bound grid. After both lines the grid is empty, so rows from a previously
        ' loaded month never mix with this month's rows.
        DGV_DisplayMonthWise.DataSource = Nothing
        DGV_DisplayMonthWise.Rows.Clear()
        Try

            ' XML to Excel View(formating Excel)

            Dim Vnos As String
            ' Every return after this point calls EndProgressBar first, and the final Catch calls
            ' it twice.
            GlobalVariable1.STartProgressBar()
            Vnos = Nothing
            ' RequestXML is reset and refilled here just before Response_TallyRequest runs; no
            ' later step in this method reads it.
            GlobalVariable1.RequestXML = Nothing

            Try
                ' The envelope asks Tally for an XML Data export of the report named Sales
                ' Vouchers, with SVFROMDATE and SVTODATE taken from Month_StartDate and
                ' Month_EndDate. The tripled quotes put a literal double quote on each side of the
                ' date, so a start value D is sent as "D" inside SVFROMDATE. The REPORT element
                ' marked ISMODIFY="Yes" is sent with no content.
                GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Sales Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=""Date"">""" + Month_StartDate + """</SVFROMDATE><SVTODATE TYPE=""Date"">""" + Month_EndDate + """</SVTODATE></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Sales Vouchers"" ISMODIFY=""Yes""></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                Vnos = Nothing
                ' Whatever Response_TallyRequest returns is the raw text for the rest of the
                ' method. An exception from the call lands in the Catch below, which reports a
                ' connection error and returns before any row is added.
                Vnos = GlobalVariable1.Response_TallyRequest()
                Try
                    ' Removes every question mark anywhere in the text, in tags and values alike.
                    ' The empty Catch covers a Nothing response, which then falls through to the
                    ' Nothing check further down.
                    Vnos = Vnos.Replace("?", "")
                Catch ex As Exception

                End Try
                Try
                    ' HttpReplace runs here and again right after this Try block on the success
                    ' path; its failures are ignored in both places.
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' On a connection failure the progress bar is closed and screen updating restored
                ' before the message and the return, so the grid stays empty and no sheet is
                ' added.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End Try

            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try
            ' For String operands VB treats Nothing and "" as equal in this comparison, so an
            ' empty response returns the same way as a missing one: silently, and without adding a
            ' sheet.
            If Vnos = Nothing Then
                GlobalVariable1.EndProgressBar()
                Return
            End If
            Try
                Dim Data_Power_Bi As String = Vnos
                ' Encoded CR and LF and &quot; are removed before parsing, so multi-line
                ' narrations end up on one line and quote characters disappear from every text
                ' value.
                Dim r1 As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                ' Example: a narration sent as First&#13;&#10;Second reaches the grid as
                ' FirstSecond with no space between, and &quot;A&quot; becomes A. A failing
                ' Replace is ignored and leaves Vnos as it was.
                Dim Final_String As String = r1.Replace(Data_Power_Bi, "")
                Vnos = Final_String
            Catch ex As Exception

            End Try
            Try

                ' An exception anywhere from here to the end of the voucher loop, outside the
                ' inner Try blocks, shows its message, closes the progress bar and returns. Rows
                ' already added stay in the grid, but no sheet is added.
                Dim doc As XmlDocument = New XmlDocument()
                Try
                    ' The text is first parsed in memory. Only if that throws is GetNewXMLFile
                    ' given the same text, and the document reloaded from test_Db.XML under
                    ' pfFolderPath\PRISAREX\T_CAAT. That file is deleted near the end of a
                    ' successful run. If the second Load also fails, the outer Catch ends the
                    ' method.
                    doc.Load(New StringReader(Vnos))
                Catch ex As Exception
                    GetNewXMLFile(Vnos)
                    doc.Load(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End Try

                ' The path is absolute from the document root, so only VOUCHER elements nested
                ' exactly under ENVELOPE/BODY/DATA/TALLYMESSAGE are read. An envelope with none of
                ' them gives an empty grid and the No Records Found sheet.
                Dim IvdNodeVs As XmlNodeList = doc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/TALLYMESSAGE/VOUCHER")
                Dim NodeV As XmlNode
                For Each NodeV In IvdNodeVs

                    ' All ten fields are reset for each voucher, so a value missing from one
                    ' voucher can never carry over from the voucher before it.
                    Dim Billnodedate As String = Nothing
                    Dim Billnodename As String = Nothing
                    Dim party_gst As String = Nothing
                    Dim Party_Name As String = Nothing
                    Dim Narration As String = Nothing
                    Dim Tally_Date As String = Nothing
                    Dim place_of_supply As String = Nothing
                    Dim GST_Reg_Type As String = Nothing
                    Dim partystate As String = Nothing
                    Dim Narration_PlaceOfSupply As String = Nothing
                    Try
                        ' SelectSingleNode returns Nothing when the child element is missing, and
                        ' reading InnerText then throws. Each field has its own Try, so one
                        ' missing element leaves only that variable as Nothing, which shows as a
                        ' blank cell.
                        Billnodedate = NodeV.SelectSingleNode("DATE").InnerText

                    Catch ex As Exception

                    End Try
                    Try
                        Billnodename = NodeV.SelectSingleNode("VOUCHERTYPENAME").InnerText
                    Catch ex As Exception

                    End Try
                    Try
                        ' party_gst receives the VOUCHERNUMBER text and is written to column 3.
                        ' The grid columns follow the element names in the trailing comments, not
                        ' the variable names.
                        party_gst = NodeV.SelectSingleNode("VOUCHERNUMBER").InnerText
                    Catch ex As Exception

                    End Try
                    Try
                        Party_Name = NodeV.SelectSingleNode("PARTYLEDGERNAME").InnerText
                    Catch ex As Exception

                    End Try
                    Try
                        Narration = NodeV.SelectSingleNode("NARRATION").InnerText
                    Catch ex As Exception

                    End Try
                    Try
                        ' place_of_supply receives PARTYGSTIN and goes to column 10, while
                        ' Narration_PlaceOfSupply receives PLACEOFSUPPLY and goes to column 13.
                        place_of_supply = NodeV.SelectSingleNode("PARTYGSTIN").InnerText
                    Catch ex As Exception

                    End Try
                    Try


                        GST_Reg_Type = NodeV.SelectSingleNode("GSTREGISTRATIONTYPE").InnerText

                    Catch ex As Exception

                    End Try
                    Try
                        partystate = NodeV.SelectSingleNode("STATENAME").InnerText
                    Catch ex As Exception

                    End Try
                    Try
                        Narration_PlaceOfSupply = NodeV.SelectSingleNode("PLACEOFSUPPLY").InnerText
                    Catch ex As Exception

                    End Try
                    Try
                        ' A Nothing or empty date skips this block and leaves Tally_Date as Nothing.
                        If (Billnodedate IsNot Nothing AndAlso Billnodedate.Length >= 8) Then

                            ' The raw date is read by position as yyyyMMdd: characters 0-3 are the
                            ' year, 4-5 the month and 6-7 the day. CDate only acts as a check,
                            ' because its result is overwritten at once. It follows the current
                            ' culture, so it may throw, but the Catch builds the same text: day,
                            ' getMonthName of the month digits, and year, separated by spaces. If
                            ' getMonthName itself throws, the Catch repeats the call and that
                            ' exception reaches the outer handler.
                            Tally_Date = CDate(Billnodedate.Substring(6, 2) & "/" & Billnodedate.Substring(4, 2) & "/" & Billnodedate.Substring(0, 4))
                            Tally_Date = Billnodedate.Substring(6, 2) & " " & getMonthName(Billnodedate.Substring(4, 2)) & " " & Billnodedate.Substring(0, 4)
                        End If
                    Catch ex As Exception
                        Tally_Date = Billnodedate.Substring(6, 2) & " " & getMonthName(Billnodedate.Substring(4, 2)) & " " & Billnodedate.Substring(0, 4)

                    End Try
                    ' One row is added per voucher before its entries are read. The first ledger
                    ' line found fills columns 1, 4 and 5 of this same row. Each later line gets a
                    ' new row with columns 0, 2, 3, 6, 7 and 10 to 13 copied. Columns 8 and 9 are
                    ' left for the ODBC lookup.
                    DGV_DisplayMonthWise.Rows.Add()
                    DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(0).Value = Tally_Date '".DATE"
                    DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(2).Value = Billnodename '".VOUCHERTYPENAME"
                    DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(3).Value = party_gst '".VOUCHERNUMBER"
                    DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(6).Value = Party_Name  '".Party_Name"
                    DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(7).Value = Narration '".NARRATION"
                    DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(10).Value = place_of_supply '".PARTYGSTIN"
                    DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(11).Value = GST_Reg_Type '"GSTREGISTRATIONTYPE"
                    DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(12).Value = partystate '"PartyStateName"
                    DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(13).Value = Narration_PlaceOfSupply '"Place_Of_Supply"

                    Dim Amountname As String = Nothing
                    Dim Amountvalue As String = Nothing
                    Dim Amountname1 As String = Nothing
                    Dim Amountvalue1 As String = Nothing

                    ' Only direct LEDGERENTRIES.LIST children of the voucher are read here; the
                    ' other two lists follow below with the same row logic.
                    Dim AmountNodes As XmlNodeList = NodeV.SelectNodes("LEDGERENTRIES.LIST")
                    ' check counts ledger lines across all three lists of this voucher and is
                    ' never reset between them. So only the first line found, from whichever list
                    ' has one first, shares the voucher's row, and every later line gets its own
                    ' row. A voucher with no lines keeps one row with empty ledger and amount
                    ' cells.
                    Dim check As Integer = 0
                    For Each NodeA As XmlNode In AmountNodes
                        If (check = 0) Then
                            Amountname = ""
                            Amountvalue = ""
                            ' Both reads share one Try, so a missing LEDGERNAME also skips AMOUNT
                            ' and both stay empty strings rather than Nothing. That keeps the
                            ' Contains calls below from throwing.
                            Try
                                Amountname = NodeA.SelectSingleNode("LEDGERNAME").InnerText
                                Amountvalue = NodeA.SelectSingleNode("AMOUNT").InnerText

                            Catch ex As Exception

                            End Try
                            DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(1).Value = Amountname
                            ' The sign decides the column: text containing a minus goes to column
                            ' 4 without it, and any other text goes to column 5 as it is. An empty
                            ' amount contains neither character, so it writes an empty string into
                            ' column 5.
                            If Amountvalue.Contains("-") Then
                                If Amountvalue.Contains("=") Then

                                    Dim aryStr() As String

                                    ' Splitting the Amountvalue 
                                    ' by the character "="
                                    aryStr = Amountvalue.Split("=")
                                    ' Only the part after the first equals sign is kept, and any
                                    ' third part is dropped. Example: "X = -₹ 250.00" splits into
                                    ' "X " and " -₹ 250.00", and removing "-₹ " leaves " 250.00".
                                    ' The leading space is stripped later by the digit-only
                                    ' cleanup.
                                    DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = aryStr(1).Replace("-₹ ", "")
                                Else
                                    ' Example: "-1500.00" becomes "1500.00". Replace removes every
                                    ' minus sign in the text, not just a leading one.
                                    DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = Amountvalue.Replace("-", "")
                                End If


                            Else
                                If Amountvalue.Contains("=") Then


                                    Dim aryStr() As String

                                    ' Splitting the Amountvalue 
                                    ' by the character "="
                                    aryStr = Amountvalue.Split("=")
                                    ' The text removed here is " ₹ " with a space on each side,
                                    ' unlike "-₹ " in the minus branch. Any symbols or spaces that
                                    ' survive either removal are stripped by the cleanup loop
                                    ' after parsing.
                                    DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = aryStr(1).Replace(" ₹ ", "")
                                Else
                                    DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = Amountvalue
                                End If

                            End If
                        Else
                            ' Each extra line gets a full copy of the voucher's header fields, so
                            ' no row in the sheet depends on a row above it for its date, type or
                            ' number.
                            DGV_DisplayMonthWise.Rows.Add()
                            DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(0).Value = Tally_Date '".DATE"
                            DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(2).Value = Billnodename '".VOUCHERTYPENAME"
                            DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(3).Value = party_gst '".VOUCHERNUMBER"
                            DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(6).Value = Party_Name  '".Party_Name"
                            DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(7).Value = Narration '".NARRATION"
                            DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(10).Value = place_of_supply '".PARTYGSTIN"
                            DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(11).Value = GST_Reg_Type '"GSTREGISTRATIONTYPE"
                            DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(12).Value = partystate '"PartyStateName"
                            DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(13).Value = Narration_PlaceOfSupply '"Place_Of_Supply"

                            Amountname1 = ""
                            Amountvalue1 = ""
                            Try
                                ' Amountname1 and Amountvalue1 are reset to empty strings for each
                                ' line, so a missing element shows blank instead of repeating the
                                ' previous line's ledger or amount.
                                Amountname1 = NodeA.SelectSingleNode("LEDGERNAME").InnerText
                                Amountvalue1 = NodeA.SelectSingleNode("AMOUNT").InnerText

                            Catch ex As Exception

                            End Try

                            DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(1).Value = Amountname1


                            If Amountvalue1.Contains("-") Then
                                If Amountvalue1.Contains("=") Then

                                    Dim aryStr() As String

                                    ' Splitting the Amountvalue 
                                    ' by the character "="
                                    aryStr = Amountvalue1.Split("=")
                                    DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = aryStr(1).Replace("-₹ ", "")
                                Else
                                    DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = Amountvalue1.Replace("-", "")
                                End If

                            Else
                                If Amountvalue1.Contains("=") Then

                                    Dim aryStr() As String

                                    ' Splitting the Amountvalue 
                                    ' by the character "="
                                    aryStr = Amountvalue1.Split("=")
                                    DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = aryStr(1).Replace(" ₹ ", "")
                                Else
                                    DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = Amountvalue1
                                End If

                            End If


                        End If
                        ' The counter rises for every line, including lines whose elements were
                        ' missing, so a line with no LEDGERNAME still takes the voucher's row when
                        ' it comes first.
                        check = check + 1
                    Next

                    ' Unlike the LEDGERENTRIES loop above, this loop has its own Try. An exception
                    ' here drops only the remaining ALLLEDGERENTRIES lines of this voucher, and
                    ' parsing carries on with its accounting allocations and the next voucher. An
                    ' exception in the first loop instead ends the whole parse through the outer
                    ' Catch.
                    Try


                        ' The code reads both LEDGERENTRIES.LIST and ALLLEDGERENTRIES.LIST and
                        ' never compares them, so a ledger present in both lists gets two rows.
                        Dim AmountAllNodes As XmlNodeList = NodeV.SelectNodes("ALLLEDGERENTRIES.LIST")
                        For Each NodeAll As XmlNode In AmountAllNodes
                            ' This branch is reached only when the LEDGERENTRIES list was empty,
                            ' because otherwise check is already above 0.
                            If (check = 0) Then
                                Amountname = ""
                                Amountvalue = ""
                                Try
                                    Amountname = NodeAll.SelectSingleNode("LEDGERNAME").InnerText
                                    Amountvalue = NodeAll.SelectSingleNode("AMOUNT").InnerText

                                Catch ex As Exception

                                End Try
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(1).Value = Amountname
                                If Amountvalue.Contains("-") Then
                                    If Amountvalue.Contains("=") Then

                                        Dim aryStr() As String

                                        ' Splitting the Amountvalue 
                                        ' by the character "="
                                        aryStr = Amountvalue.Split("=")
                                        DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = aryStr(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = Amountvalue.Replace("-", "")
                                    End If


                                Else
                                    If Amountvalue.Contains("=") Then


                                        Dim aryStr() As String

                                        ' Splitting the Amountvalue 
                                        ' by the character "="
                                        aryStr = Amountvalue.Split("=")
                                        DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = aryStr(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = Amountvalue
                                    End If

                                End If
                            Else
                                DGV_DisplayMonthWise.Rows.Add()
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(0).Value = Tally_Date '".DATE"
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(2).Value = Billnodename '".VOUCHERTYPENAME"
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(3).Value = party_gst '".VOUCHERNUMBER"
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(6).Value = Party_Name  '".Party_Name"
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(7).Value = Narration '".NARRATION"
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(10).Value = place_of_supply '".PARTYGSTIN"
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(11).Value = GST_Reg_Type '"GSTREGISTRATIONTYPE"
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(12).Value = partystate '"PartyStateName"
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(13).Value = Narration_PlaceOfSupply '"Place_Of_Supply"

                                Amountname1 = ""
                                Amountvalue1 = ""
                                Try
                                    Amountname1 = NodeAll.SelectSingleNode("LEDGERNAME").InnerText
                                    Amountvalue1 = NodeAll.SelectSingleNode("AMOUNT").InnerText

                                Catch ex As Exception

                                End Try

                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(1).Value = Amountname1


                                If Amountvalue1.Contains("-") Then
                                    If Amountvalue1.Contains("=") Then

                                        Dim aryStr() As String

                                        ' Splitting the Amountvalue 
                                        ' by the character "="
                                        aryStr = Amountvalue1.Split("=")
                                        DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = aryStr(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = Amountvalue1.Replace("-", "")
                                    End If

                                Else
                                    If Amountvalue1.Contains("=") Then

                                        Dim aryStr() As String

                                        ' Splitting the Amountvalue 
                                        ' by the character "="
                                        aryStr = Amountvalue1.Split("=")
                                        DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = aryStr(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = Amountvalue1
                                    End If

                                End If


                            End If


                            check = check + 1
                        Next

                    Catch ex As Exception

                    End Try


                    Try


                        ' Allocations are collected under every inventory entry of the voucher,
                        ' one grid row per allocation, with the same split of amounts into columns
                        ' 4 and 5 as above. Like the previous Try, this one keeps a failure local
                        ' to this voucher.
                        Dim AmountCategoryNodes As XmlNodeList = NodeV.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                        For Each NodeA As XmlNode In AmountCategoryNodes
                            ' The voucher's own row is used here only when the voucher had no
                            ' lines in either earlier list.
                            If (check = 0) Then
                                Amountname = ""
                                Amountvalue = ""
                                Try
                                    Amountname = NodeA.SelectSingleNode("LEDGERNAME").InnerText
                                    Amountvalue = NodeA.SelectSingleNode("AMOUNT").InnerText

                                Catch ex As Exception

                                End Try
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(1).Value = Amountname
                                If Amountvalue.Contains("-") Then
                                    If Amountvalue.Contains("=") Then

                                        Dim aryStr() As String

                                        ' Splitting the Amountvalue 
                                        ' by the character "="
                                        aryStr = Amountvalue.Split("=")
                                        DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = aryStr(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = Amountvalue.Replace("-", "")
                                    End If


                                Else
                                    If Amountvalue.Contains("=") Then


                                        Dim aryStr() As String

                                        ' Splitting the Amountvalue 
                                        ' by the character "="
                                        aryStr = Amountvalue.Split("=")
                                        DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = aryStr(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = Amountvalue
                                    End If

                                End If
                            Else
                                DGV_DisplayMonthWise.Rows.Add()
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(0).Value = Tally_Date '".DATE"
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(2).Value = Billnodename '".VOUCHERTYPENAME"
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(3).Value = party_gst '".VOUCHERNUMBER"
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(6).Value = Party_Name  '".Party_Name"
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(7).Value = Narration '".NARRATION"
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(10).Value = place_of_supply '".PARTYGSTIN"
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(11).Value = GST_Reg_Type '"GSTREGISTRATIONTYPE"
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(12).Value = partystate '"PartyStateName"
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(13).Value = Narration_PlaceOfSupply '"Place_Of_Supply"

                                Amountname1 = ""
                                Amountvalue1 = ""
                                Try
                                    Amountname1 = NodeA.SelectSingleNode("LEDGERNAME").InnerText
                                    Amountvalue1 = NodeA.SelectSingleNode("AMOUNT").InnerText

                                Catch ex As Exception

                                End Try

                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(1).Value = Amountname1


                                If Amountvalue1.Contains("-") Then
                                    If Amountvalue1.Contains("=") Then

                                        Dim aryStr() As String

                                        ' Splitting the Amountvalue 
                                        ' by the character "="
                                        aryStr = Amountvalue1.Split("=")
                                        DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = aryStr(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = Amountvalue1.Replace("-", "")
                                    End If

                                Else
                                    If Amountvalue1.Contains("=") Then

                                        Dim aryStr() As String

                                        ' Splitting the Amountvalue 
                                        ' by the character "="
                                        aryStr = Amountvalue1.Split("=")
                                        DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = aryStr(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = Amountvalue1
                                    End If

                                End If


                            End If
                            check = check + 1
                        Next
                    Catch ex As Exception

                    End Try

                Next
            Catch ex As Exception

                GlobalVariable1.EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Return
            End Try
            ' Either box triggers one lookup that fills both columns 8 and 9. The column of a box
            ' left clear is removed later by the header loop near the end.
            If Chk_MW_Trans_Parent.Checked = True Or Chk_MW_Trans_PriGrp.Checked = True Then
                Try


                    Dim DB As New Odbc.OdbcConnection
                    Dim dt As New Data.DataTable
                    Try
                        'Odbc connection string  if machine 32-bit / 64-bit
                        If IntPtr.Size = 4 Then
                            ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the
                            ' DSN follows the bitness of the Excel process hosting the add-in, not
                            ' the machine's. Both connection strings name port 9000 on the local
                            ' server.
                            DB = New Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                        ElseIf IntPtr.Size = 8 Then
                            DB = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                        End If
                    Catch ex As Exception

                    End Try
                    Dim SQLString As String = ""

                    ' Selects each ledger's name, parent and primary group from ListofAllLedgers.
                    ' The matching loop reads these three columns by position 0, 1 and 2.
                    SQLString = "Select $Name,$Parent,$_PrimaryGroup from ListofAllLedgers"
                    ' If IntPtr.Size were neither 4 nor 8, DB would stay without a connection
                    ' string and Open would throw. Any ODBC failure lands in the outer Catch, so
                    ' columns 8 and 9 stay empty and a message is shown.
                    DB.Open()
                    Try
                        'Fill data using data adapter
                        Dim RepDa As New Odbc.OdbcDataAdapter(SQLString, DB)
                        RepDa.Fill(dt)
                    Finally
                        ' Finally closes the connection even when Fill throws. That exception then
                        ' reaches the Catch below, which reports it and skips the matching.
                        DB.Close()
                    End Try
                    ' Each ledger from Tally is compared with every grid row, so the work grows
                    ' with ledgers times rows. Matching is by ledger name in column 1, ignoring
                    ' case. If Tally returns a name twice, the later record's values are the ones
                    ' left in the row.
                    For Each Ledger_row As DataRow In dt.Rows
                        For i As Integer = 0 To DGV_DisplayMonthWise.RowCount - 1
                            If LCase(Ledger_row(0)) = LCase(DGV_DisplayMonthWise.Rows(i).Cells(1).Value) Then
                                DGV_DisplayMonthWise.Rows(i).Cells(8).Value = Ledger_row(1)
                                DGV_DisplayMonthWise.Rows(i).Cells(9).Value = Ledger_row(2)
                            End If
                        Next
                    Next
                Catch ex As Exception
                    MessageBox.Show("Error in Tally ODBC Connection: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Try

            End If


            Try
                ' Both amount columns are rebuilt as text holding only digits and dots. Example: "
                ' 1,250.50" becomes "1250.50", because the space and the comma fail the Select and
                ' each Replace removes every copy of that character. After this pass no amount
                ' carries a sign; only its column, 4 or 5, tells the two sides apart.
                For i As Integer = 0 To DGV_DisplayMonthWise.Rows.Count - 1 Step +1
                    If DGV_DisplayMonthWise.Rows(i).Cells(4).Value IsNot Nothing Then
                        DGV_DisplayMonthWise.Rows(i).Cells(4).Value = DGV_DisplayMonthWise.Rows(i).Cells(4).Value.ToString.Replace("-", "")

                        Dim CBal_Number As String = DGV_DisplayMonthWise.Rows(i).Cells(4).Value
                        ' An empty string compares equal to Nothing here, so an empty cell skips
                        ' the filter and is written back unchanged.
                        If CBal_Number <> Nothing Then
                            ' For Each walks the string as it was when the loop began, so
                            ' reassigning CBal_Number inside the loop does not disturb the
                            ' iteration.
                            For Each [char] In CBal_Number
                                ' Test for characters 0-9.
                                Select Case [char]
                                    Case "."c, "0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c
                                        ' Is number.
                                        Exit Select
                                    Case Else
                                        CBal_Number = CBal_Number.Replace([char], String.Empty)
                                End Select
                            Next

                        End If
                        DGV_DisplayMonthWise.Rows(i).Cells(4).Value = CBal_Number
                    End If
                    ' Column 5 needs no minus removal, because only amounts without a minus were
                    ' written to it; the character filter would still remove one.
                    If DGV_DisplayMonthWise.Rows(i).Cells(5).Value IsNot Nothing Then
                        Dim CBal_Number As String = DGV_DisplayMonthWise.Rows(i).Cells(5).Value
                        If CBal_Number <> Nothing Then
                            For Each [char] In CBal_Number
                                ' Test for characters 0-9.
                                Select Case [char]
                                    Case "."c, "0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c
                                        ' Is number.
                                        Exit Select
                                    Case Else
                                        CBal_Number = CBal_Number.Replace([char], String.Empty)
                                End Select
                            Next

                        End If
                        DGV_DisplayMonthWise.Rows(i).Cells(5).Value = CBal_Number

                    End If

                Next
            Catch ex As Exception

            End Try

            ' This alignment affects only the grid on the form; the Excel sheet gets its own
            ' alignment after the paste.
            DGV_DisplayMonthWise.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_DisplayMonthWise.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            ' Each MonthName value pairs with a Details key and a Summary key, and the chosen key
            ' is later looked up in GlobalVariable1.ListOfSheetNames to name the new sheet. The
            ' keys are passed exactly as written, including the lower-case march in the March
            ' Summary key. If no branch matches, or neither radio button is checked, GFName keeps
            ' the value it held before this call.
            If MonthName = "AllVch_April" Then
                If Rb_MW_Details.Checked = True Then
                    GlobalVariable1.GFName = "SalesReg_Det_April"
                ElseIf Rb_MW_Summary.Checked = True Then
                    GlobalVariable1.GFName = "SalesReg_Sum_April"
                End If

            ElseIf MonthName = "AllVch_May" Then
                If Rb_MW_Details.Checked = True Then
                    GlobalVariable1.GFName = "SalesReg_Det_May"
                ElseIf Rb_MW_Summary.Checked = True Then
                    GlobalVariable1.GFName = "SalesReg_Sum_May"
                End If

            ElseIf MonthName = "AllVch_June" Then
                If Rb_MW_Details.Checked = True Then
                    GlobalVariable1.GFName = "SalesReg_Det_June"
                ElseIf Rb_MW_Summary.Checked = True Then
                    GlobalVariable1.GFName = "SalesReg_Sum_June"
                End If

            ElseIf MonthName = "AllVch_July" Then
                If Rb_MW_Details.Checked = True Then
                    GlobalVariable1.GFName = "SalesReg_Det_July"
                ElseIf Rb_MW_Summary.Checked = True Then
                    GlobalVariable1.GFName = "SalesReg_Sum_July"
                End If

            ElseIf MonthName = "AllVch_August" Then
                If Rb_MW_Details.Checked = True Then
                    GlobalVariable1.GFName = "SalesReg_Det_Aug"
                ElseIf Rb_MW_Summary.Checked = True Then
                    GlobalVariable1.GFName = "SalesReg_Sum_Aug"
                End If

            ElseIf MonthName = "AllVch_September" Then
                If Rb_MW_Details.Checked = True Then
                    GlobalVariable1.GFName = "SalesReg_Det_Sep"
                ElseIf Rb_MW_Summary.Checked = True Then
                    GlobalVariable1.GFName = "SalesReg_Sum_Sep"
                End If

            ElseIf MonthName = "AllVch_October" Then
                If Rb_MW_Details.Checked = True Then
                    GlobalVariable1.GFName = "SalesReg_Det_Oct"
                ElseIf Rb_MW_Summary.Checked = True Then
                    GlobalVariable1.GFName = "SalesReg_Sum_Oct"
                End If


            ElseIf MonthName = "AllVch_November" Then
                If Rb_MW_Details.Checked = True Then
                    GlobalVariable1.GFName = "SalesReg_Det_Nov"
                ElseIf Rb_MW_Summary.Checked = True Then
                    GlobalVariable1.GFName = "SalesReg_Sum_Nov"
                End If


            ElseIf MonthName = "AllVch_December" Then
                If Rb_MW_Details.Checked = True Then
                    GlobalVariable1.GFName = "SalesReg_Det_Dec"
                ElseIf Rb_MW_Summary.Checked = True Then
                    GlobalVariable1.GFName = "SalesReg_Sum_Dec"
                End If


            ElseIf MonthName = "AllVch_January" Then
                If Rb_MW_Details.Checked = True Then
                    GlobalVariable1.GFName = "SalesReg_Det_Jan"
                ElseIf Rb_MW_Summary.Checked = True Then
                    GlobalVariable1.GFName = "SalesReg_Sum_Jan"
                End If


            ElseIf MonthName = "AllVch_February" Then
                If Rb_MW_Details.Checked = True Then
                    GlobalVariable1.GFName = "SalesReg_Det_Feb"
                ElseIf Rb_MW_Summary.Checked = True Then
                    GlobalVariable1.GFName = "SalesReg_Sum_Feb"
                End If


            ElseIf MonthName = "AllVch_March" Then
                If Rb_MW_Details.Checked = True Then
                    GlobalVariable1.GFName = "SalesReg_Det_March"
                ElseIf Rb_MW_Summary.Checked = True Then
                    GlobalVariable1.GFName = "SalesReg_Sum_march"
                End If

            End If
            ' An empty grid still produces a sheet. It is added after the active sheet, named
            ' through the same lookup as the data path, recorded in Ary_SelectedMonthNames, and
            ' left holding only No Records Found in A1.
            If DGV_DisplayMonthWise.RowCount = 0 Then
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                Dim SName As String = GlobalVariable1.GFName
                Try
                    ' If the lookup or the rename throws, the sheet keeps the name Excel gave it
                    ' and nothing is added to Ary_SelectedMonthNames.
                    Dim RName As String = GlobalVariable1.ListOfSheetNames(SName)

                    Globals.ThisAddIn.Application.ActiveSheet.Name = RName
                    GlobalVariable1.Ary_SelectedMonthNames.Add(RName)
                Catch ex As Exception

                End Try
                Try
                    ' A1:XFD1048576 spans every cell of a worksheet with 16,384 columns and
                    ' 1,048,576 rows, so the whole sheet is cleared before the message is written.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                Catch ex As Exception

                End Try
                GlobalVariable1.EndProgressBar()
                Exit Sub
            End If

            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

            Dim SheetName As String = GlobalVariable1.GFName
            Try
                ' Same rule as the empty-grid path: a failed lookup or rename is ignored and
                ' leaves the default sheet name, unrecorded.
                Dim ripp_name As String = GlobalVariable1.ListOfSheetNames(SheetName)

                Globals.ThisAddIn.Application.ActiveSheet.Name = ripp_name
                GlobalVariable1.Ary_SelectedMonthNames.Add(ripp_name)
            Catch ex As Exception

            End Try
            Try
                GlobalVariable1.Delimiters()
            Catch ex As Exception

            End Try

            ' Row 1 gets the grid's header texts, at i + 1 because Excel cells are 1-based. The
            ' column-removal loop near the end compares against these texts, so renaming a grid
            ' column header changes which sheet column that loop can delete.
            For i As Integer = 0 To DGV_DisplayMonthWise.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = DGV_DisplayMonthWise.Columns(i).HeaderText.ToString()
            Next


            Dim SourceSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim MissingValue As Object = System.Reflection.Missing.Value
            With SourceSheet
                .Range("A1", MissingValue).EntireRow.Font.Bold = True
                ' The rows reach Excel through the clipboard instead of cell by cell. Without
                ' header text, SelectAll plus GetClipboardContent gives every grid row as
                ' tab-separated Unicode text, which is pasted in one call. Anything the user had
                ' on the clipboard is replaced and then cleared.
                DGV_DisplayMonthWise.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_DisplayMonthWise.SelectAll()
                Dim dataString As String = TryCast(DGV_DisplayMonthWise.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(dataString, TextDataFormat.UnicodeText)

                ' The target starts at A2 because row 1 already holds the headers, and it ends at
                ' row RowCount + 1. For example, 30 grid rows fill sheet rows 2 to 31, across as
                ' many columns as the grid has.
                .Range("A2" & ":" & ConvertToLetter(CInt(DGV_DisplayMonthWise.ColumnCount)) & DGV_DisplayMonthWise.RowCount + 1, MissingValue).Select()
                .Paste()
                Clipboard.Clear()
            End With

            ' SourceSheet is not used after this call; the formatting below reaches the sheet
            ' through ActiveSheet again.
            releaseObject1(SourceSheet)

            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            ' Alignment is set in layers and the last setting wins. The used range goes top-left
            ' here, row 1 is centred below, and columns A, D, E and F are later switched to right
            ' alignment.
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            ' Columns are autofit first and then capped: any column wider than 80 is set to 80
            ' with wrapping turned on, so long narrations or names grow in height instead of
            ' width. Each column is selected and its width read through Selection, so the
            ' selection moves on every pass.
            For i As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select()
            Next

            Try

                ' Sheet column E holds grid column 4 and F holds grid column 5, so both amount
                ' columns get the Comma style.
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

                ' Column A (grid column 0, the date) and columns D to F (the voucher number and
                ' both amounts) end up right-aligned, overriding the left alignment set above.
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
            GlobalVariable1.FreezeHeaderRow()
            If Rb_MW_Details.Checked = True Then


            ElseIf Rb_MW_Summary.Checked = True Then
                Try
                    ' In Summary mode every row whose column E cell is blank is deleted. That
                    ' removes lines whose amount went to column F, and any row with no amount in
                    ' E. SpecialCells throws when column E has no blank cells, and the empty Catch
                    ' treats that as nothing to delete.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("E").SpecialCells(Excel.XlCellType.xlCellTypeBlanks).EntireRow.Delete()

                Catch ex As Exception

                End Try


            End If

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                Globals.ThisAddIn.Application.ScreenUpdating = False
                ' The loop walks from column 25 down to 1. Deleting a column then only shifts
                ' columns to its right, which were already checked, so no column is skipped. It
                ' runs before HormoniseColName, so it compares the grid's own header texts, and
                ' each unticked box removes every column carrying its header.
                Dim col = 25

                Do
                    If Not Chk_MW_Trans_PriGrp.Checked Then
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, col).Value = "PrimaryGroup" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(col).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    End If

                    If Not Chk_MW_Trans_Parent.Checked Then
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, col).Value = "Parent" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(col).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    End If

                    If Not Chk_MW_Narration.Checked Then
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, col).Value = "Narration" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(col).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    End If

                    If Not Chk_MW_PartyLedgerName.Checked Then
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, col).Value = "PartyName" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(col).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    End If
                    If Not Chk_MW_PartyGSTIN.Checked Then
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, col).Value = "PartyGSTIN" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(col).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    End If

                    If Not Chk_MW_GSTRegType.Checked Then
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, col).Value = "GST_Registration_Type" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(col).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    End If

                    If Not Chk_MW_StateName.Checked Then
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, col).Value = "State" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(col).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    End If

                    If Not Chk_MW_PlaceofSupply.Checked Then
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, col).Value = "Place_of_Supply" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(col).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    End If
                    col = col - 1
                Loop While col >= 1
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.Cells(1, 1).select()
            GlobalVariable1.EndProgressBar()
            Try
                ' The fallback XML file is removed whenever it exists, whether or not this run
                ' wrote it.
                If System.IO.File.Exists(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") = True Then

                    System.IO.File.Delete(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")

                End If
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                ' AutoFilter on A1 applies to the block of data around it, giving the header row
                ' its filter buttons.
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception

            End Try

            Try
                GlobalVariable1.HormoniseColName()
                GlobalVariable1.HormoniseWorksheetName()
            Catch ex As Exception

            End Try
            Try
                ' After the Summary deletions the data rows can be gone while the headers remain.
                ' When the first five cells of row 2 are all empty, the sheet is cleared and
                ' marked No Records Found like the empty-grid path, though its name stays in
                ' Ary_SelectedMonthNames.
                If ((Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing) And
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing) Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                End If
            Catch ex As Exception

            End Try

            ' The method ends with A1 selected on the new sheet, which stays active. The next call
            ' therefore adds its sheet right after this one.
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
        Catch ex As Exception
            ' Catch-all for any step without its own Try, such as adding the sheet, the clipboard
            ' paste or the formatting calls. The message is shown and the sheet is left in
            ' whatever state it had reached.
            GlobalVariable1.EndProgressBar()
            System.Windows.Forms.MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            GlobalVariable1.EndProgressBar()
        End Try
    End Sub
End Class
