' Imports sales vouchers from an accounting server's XML export into a new Excel worksheet, with
' helpers that add Parent and PrimaryGroup columns to a trendline sheet. SalesBasic builds the
' request in the shared RequestXML and receives the reply. It strips line-break and quote
' entities, then turns each VOUCHER element into grid rows, one per ledger line, and can look up
' each ledger's Parent and PrimaryGroup over ODBC. The grid is copied through the clipboard onto a
' sheet added after the active one. That sheet is formatted, trimmed in Summary mode, cleared of
' optional columns whose boxes are unticked, and optionally sorted and handed to the trendline
' routines. Add_ParentAndPrimaryGroup needs TrendLine_SheetName set first; it calls LedgersList,
' which fills a temporary ledger sheet and leaves its name in LedgersListName and its row count in
' RCnt for the lookup formulas.
Imports System.Linq
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Windows.Forms.DataVisualization.Charting
Imports Microsoft.Office.Interop
Imports WINCER_GRD
Imports T_CAAT.GlobalVariable1
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports System.Net.WebRequestMethods
Imports Newtonsoft.Json
Imports System.Net.Http
Imports System.Diagnostics.Eventing
Imports System.Xml
Imports System.IO
Partial Public Class Frm_SalesReg_Basic
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the whole import in one pass on the form's thread and reads the period and option
    ''' controls directly, so they must be set before it is called. The grid DGV_Display_Vch is the
    ''' staging area: rows are added to it while the reply is parsed, and its full contents are what
    ''' reach the sheet. Both a successful run and the no-records path close the form.
    ''' </summary>
    Private Sub SalesBasic()
        ' Alerts and screen updating stay off for the whole import. They are restored at 695 on a
        ' normal finish and in the outer Catch.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            ' Only the date parts are compared, so the time of day held by the pickers is ignored.
            If Dtp_StartDate_Vch.Value.Date > Dtp_EndDate_Vch.Value.Date Then
                MessageBox.Show("Check the Start and End Period Dates.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' This check runs before the progress bar is started, so there is no bar to end on
                ' this exit.
                Exit Sub
            End If

            ' The progress bar started here is ended on the error and empty-result exits below and
            ' at 614.
            GlobalVariable1.STartProgressBar()
            Dim GetResponse As String = Nothing
            ' Cleared so that a request left over from an earlier run is not sent again when
            ' neither period option is checked.
            GlobalVariable1.RequestXML = Nothing
            Try
                ' The gateway option sends no period, so Tally applies its own current period. The
                ' custom option adds SVFROMDATE/SVTODATE as day/month/year without zero padding,
                ' for example 5/4/2024.
                If Rb_TallyGateway_Vch.Checked = True Then
                    ' Both envelopes ask for the same Sales Vouchers report in XML form and differ
                    ' only in the two period variables.
                    GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Sales Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Sales Vouchers"" ISMODIFY=""Yes""></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                ElseIf Rb_Custom_Vch.Checked = True Then
                    ' The period is built from the pickers' Day, Month and Year numbers joined
                    ' with "/", with no culture formatting, so the text is the same on every
                    ' machine locale.
                    GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Sales Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=""Date"">" & Dtp_StartDate_Vch.Value.Day & "/" & Dtp_StartDate_Vch.Value.Month & "/" & Dtp_StartDate_Vch.Value.Year & "</SVFROMDATE><SVTODATE TYPE=""Date"">" & Dtp_EndDate_Vch.Value.Day & "/" & Dtp_EndDate_Vch.Value.Month & "/" & Dtp_EndDate_Vch.Value.Year & "</SVTODATE></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Sales Vouchers"" ISMODIFY=""Yes""></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                End If
                Try
                    ' This copy of the request is later stored in the activity log as ALgReSecFld
                    ' (442).
                    GlobalVariable1.gReSecFld = GlobalVariable1.RequestXML
                Catch ex As Exception
                End Try
                GetResponse = Nothing
                ' Response_TallyRequest takes no argument, so the request reaches it only through
                ' the shared RequestXML set above; its reply is the raw XML text that is cleaned
                ' and parsed below.
                GetResponse = GlobalVariable1.Response_TallyRequest()
                Try
                    ' Every "?" is removed from the response before parsing, including any that
                    ' are part of ledger names or narrations.
                    GetResponse = GetResponse.Replace("?", "")
                Catch ex As Exception

                End Try
                Try
                    ' Errors from HttpReplace are ignored here and in the repeat call below, so
                    ' they never stop the import.
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                ' A failed request or reply ends the progress bar and stops before any row is
                ' added to the grid.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                ' This runs again outside the connection block, so on the normal path HttpReplace
                ' is called twice.
                GlobalVariable1.HttpReplace()
            Catch ex As Exception
            End Try
            ' In VB, comparing a string with Nothing is also True for an empty string, so an empty
            ' reply from Tally ends here silently with no message.
            If GetResponse = Nothing Then
                GlobalVariable1.EndProgressBar()
                Exit Sub
            End If
            Try
                Dim input As String = GetResponse ' Your string variable
                ' Carriage-return and line-feed character references and &quot; are removed before
                ' parsing. Multi-line narrations become single-line text and quote characters
                ' disappear from names and narrations. The two-part CRLF alternative is listed
                ' first so a pair is removed in one match.
                Dim pattern As String = "&#13;&#10;|&#10;|&#13;|&quot;" ' Pattern to match '&#13;&#10;' or '&#10;' or '&#13;' or '&quot;'

                ' Only these entities are removed. Others such as &amp; stay in the text and are
                ' decoded by the XML parser, so ampersands in ledger names survive.
                Dim regex As New Regex(pattern, RegexOptions.Compiled) ' Creating a Regex object
                Dim result As String = regex.Replace(input, "") ' Removing the matched patterns

                GetResponse = result ' Updating your string variable with the modified value

            Catch ex As Exception

            End Try
            Try
                Dim output As New Xml.XmlDocument
                Try
                    ' If the text does not parse directly, GetNewXMLFile is asked to produce the
                    ' file at this path, which is then loaded. The file is removed at 616 once the
                    ' sheet is written. A second failure falls to the outer Catch, which shows the
                    ' message and stops.
                    output.Load(New StringReader(GetResponse))
                Catch ex As Exception
                    GetNewXMLFile(GetResponse)
                    output.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try
                ' The path is absolute, so only VOUCHER elements directly under
                ' ENVELOPE/BODY/DATA/TALLYMESSAGE are read. A reply shaped differently gives an
                ' empty list, no rows, and the no-records message further down.
                Dim tl_value As Xml.XmlNodeList = output.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/TALLYMESSAGE/VOUCHER")
                ' Each VOUCHER node produces at least one grid row, because a row is added for it
                ' before any of its ledger lines are read.
                For Each nodes As Xml.XmlNode In tl_value
                    ' These fields are declared inside the loop and reset to Nothing for each
                    ' voucher, so a field missing from one voucher never carries over the previous
                    ' voucher's value.
                    Dim dt As String = Nothing
                    Dim col_vchtype As String = Nothing
                    Dim col_vchno As String = Nothing
                    Dim col_PartyName As String = Nothing
                    Dim col_Narration As String = Nothing
                    Dim col_PartyGSTIN As String = Nothing
                    Dim col_GstType As String = Nothing
                    Dim col_State_Name As String = Nothing
                    Dim col_PlaceOfSupply As String = Nothing
                    ' Each field sits in its own Try because SelectSingleNode returns Nothing for
                    ' a missing element, and reading InnerText then throws. A missing field leaves
                    ' only that value empty instead of dropping the voucher.
                    Try
                        dt = nodes.SelectSingleNode("DATE").InnerText
                    Catch ex As Exception
                    End Try
                    Try
                        col_vchtype = nodes.SelectSingleNode("VOUCHERTYPENAME").InnerText
                    Catch ex As Exception
                    End Try
                    Try
                        col_vchno = nodes.SelectSingleNode("VOUCHERNUMBER").InnerText
                    Catch ex As Exception
                    End Try
                    Try
                        col_PartyName = nodes.SelectSingleNode("PARTYLEDGERNAME").InnerText
                    Catch ex As Exception
                    End Try
                    Try
                        col_Narration = nodes.SelectSingleNode("NARRATION").InnerText
                    Catch ex As Exception
                    End Try
                    Try
                        col_PartyGSTIN = nodes.SelectSingleNode("PARTYGSTIN").InnerText
                    Catch ex As Exception
                    End Try
                    Try
                        col_GstType = nodes.SelectSingleNode("GSTREGISTRATIONTYPE").InnerText
                    Catch ex As Exception
                    End Try
                    Try
                        col_State_Name = nodes.SelectSingleNode("STATENAME").InnerText
                    Catch ex As Exception
                    End Try
                    Try
                        col_PlaceOfSupply = nodes.SelectSingleNode("PLACEOFSUPPLY").InnerText
                    Catch ex As Exception
                    End Try

                    ' newdate stays Nothing when DATE is missing or shorter than eight characters,
                    ' which leaves that row's date cell blank.
                    Dim newdate As String = Nothing
                    Try
                        If dt IsNot Nothing AndAlso dt.Length >= 8 Then
                            ' Tally sends DATE as yyyyMMdd, for example "20240405" becomes "05 " &
                            ' getMonthName("04") & " 2024". The CDate result is overwritten on the
                            ' next line, and the Catch builds the same text, so newdate never
                            ' depends on CDate parsing succeeding.
                            newdate = CDate(dt.Substring(6, 2) & "/" & dt.Substring(4, 2) & "/" & dt.Substring(0, 4))
                            newdate = dt.Substring(6, 2) & " " & getMonthName(dt.Substring(4, 2)) & " " & dt.Substring(0, 4)
                        End If
                    Catch ex As Exception
                        newdate = dt.Substring(6, 2) & " " & getMonthName(dt.Substring(4, 2)) & " " & dt.Substring(0, 4)
                    End Try

                    ' Grid columns: 0 date, 1 ledger, 2 voucher type, 3 voucher number, 4 negative
                    ' amount, 5 other amount, 6 party, 7 narration, 8 parent, 9 primary group, 10
                    ' GSTIN, 11 GST type, 12 state, 13 place of supply.
                    DGV_Display_Vch.Rows.Add()
                    ' RowCount - 1 addresses the row just added. Columns 1, 4 and 5 are filled
                    ' from the ledger lines below and columns 8 and 9 by the optional ODBC lookup;
                    ' the rest come from the voucher header read above.
                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(0).Value = newdate
                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(2).Value = col_vchtype
                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(3).Value = col_vchno
                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(6).Value = col_PartyName
                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(7).Value = col_Narration
                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(10).Value = col_PartyGSTIN
                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(11).Value = col_GstType
                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(12).Value = col_State_Name
                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(13).Value = col_PlaceOfSupply

                    ' The XPath is relative to the current voucher, so only its direct
                    ' LEDGERENTRIES.LIST children are taken.
                    Dim ledgerNames As Xml.XmlNodeList = nodes.SelectNodes("LEDGERENTRIES.LIST")
                    ' The count is shared by all three ledger lists below, so only the very first
                    ' ledger line of a voucher, from whichever list has one, fills the row added
                    ' at 148. Every later line adds a new row that repeats the voucher fields,
                    ' giving one sheet row per ledger line. A voucher with no ledger lines keeps
                    ' one row with blank ledger and amounts.
                    Dim count As Integer = 0
                    For Each ledgernameNode As Xml.XmlNode In ledgerNames
                        If count = 0 Then
                            Dim col_ledname As String = ""
                            Dim col_amt As String = ""
                            ' The name is read first inside a shared Try. A missing LEDGERNAME
                            ' leaves both values empty, while a missing AMOUNT keeps the name with
                            ' an empty amount, which falls to the non-negative branch and writes
                            ' an empty column 5.
                            Try
                                col_ledname = ledgernameNode.SelectSingleNode("LEDGERNAME").InnerText
                                col_amt = ledgernameNode.SelectSingleNode("AMOUNT").InnerText
                            Catch ex As Exception
                            End Try
                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(1).Value = col_ledname
                            ' The sign decides the column. A negative amount goes to column 4
                            ' without its minus and anything else goes to column 5, for example
                            ' "-1500.00" gives 1500.00 in column 4 and "2500.00" gives 2500.00 in
                            ' column 5. When the text holds "=", only the part after the first "="
                            ' is kept, with the rupee prefix removed. The sign test looks at the
                            ' whole text, not just that part.
                            If col_amt.Contains("-") Then
                                If col_amt.Contains("=") Then
                                    Dim array_amt As String() = col_amt.Split("=")
                                    ' array_amt(1) is the text between the first and second "=",
                                    ' so anything after a second "=" is dropped. Only the exact
                                    ' prefix "-₹ " is removed here; remaining separators are
                                    ' stripped by the character filter after the ODBC step.
                                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(4).Value = array_amt(1).Replace("-₹ ", "")
                                Else
                                    ' Every minus in the text is removed, not just a leading one,
                                    ' so "-1500.00" becomes "1500.00".
                                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(4).Value = col_amt.Replace("-", "")
                                End If
                            Else
                                If col_amt.Contains("=") Then
                                    Dim array_amt As String() = col_amt.Split("=")
                                    ' For non-negative values the removed prefix is " ₹ ", with a
                                    ' space on both sides; any other leftover characters are
                                    ' cleared later by the digit filter.
                                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(5).Value = array_amt(1).Replace(" ₹ ", "")
                                Else
                                    ' The raw text is kept here; separators and other non-digit
                                    ' characters are removed later in the cleanup loop over
                                    ' columns 4 and 5.
                                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(5).Value = col_amt
                                End If
                            End If
                        Else
                            DGV_Display_Vch.Rows.Add()
                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(0).Value = newdate
                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(2).Value = col_vchtype
                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(3).Value = col_vchno
                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(6).Value = col_PartyName
                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(7).Value = col_Narration
                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(10).Value = col_PartyGSTIN
                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(11).Value = col_GstType
                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(12).Value = col_State_Name
                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(13).Value = col_PlaceOfSupply

                            ' The ledger line is read the same way as the first line, but its
                            ' values go into the row that was just added.
                            Dim col_ledname As String = ""
                            Dim col_amt As String = ""
                            Try
                                col_ledname = ledgernameNode.SelectSingleNode("LEDGERNAME").InnerText
                                col_amt = ledgernameNode.SelectSingleNode("AMOUNT").InnerText
                            Catch ex As Exception
                            End Try
                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(1).Value = col_ledname
                            If col_amt.Contains("-") Then
                                If col_amt.Contains("=") Then
                                    Dim array_amt As String() = col_amt.Split("=")
                                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(4).Value = array_amt(1).Replace("-₹ ", "")
                                Else
                                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(4).Value = col_amt.Replace("-", "")
                                End If
                            Else
                                If col_amt.Contains("=") Then
                                    Dim array_amt As String() = col_amt.Split("=")
                                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(5).Value = array_amt(1).Replace(" ₹ ", "")
                                Else
                                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(5).Value = col_amt
                                End If
                            End If
                        End If
                        ' count rises even when the name or amount could not be read, so such a
                        ' line still uses up the voucher's first row.
                        count = count + 1
                    Next
                    ' An error inside this list stops the rest of this voucher's ALLLEDGERENTRIES
                    ' lines, but the loop over vouchers continues.
                    Try
                        Dim ledgerNamesAllLedger As Xml.XmlNodeList = nodes.SelectNodes("ALLLEDGERENTRIES.LIST")
                        For Each ledgernameNodeAllLed As Xml.XmlNode In ledgerNamesAllLedger
                            ' count carries over from the LEDGERENTRIES loop, so the first line
                            ' here fills the voucher row only when that list was empty; otherwise
                            ' every line here adds a new row.
                            If count = 0 Then
                                Dim col_ledname As String = ""
                                Dim col_amt As String = ""
                                Try
                                    col_ledname = ledgernameNodeAllLed.SelectSingleNode("LEDGERNAME").InnerText
                                    col_amt = ledgernameNodeAllLed.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(1).Value = col_ledname
                                If col_amt.Contains("-") Then
                                    If col_amt.Contains("=") Then
                                        Dim array_amt As String() = col_amt.Split("=")
                                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(4).Value = array_amt(1).Replace("-₹ ", "")
                                    Else
                                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(4).Value = col_amt.Replace("-", "")
                                    End If
                                Else
                                    If col_amt.Contains("=") Then
                                        Dim array_amt As String() = col_amt.Split("=")
                                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(5).Value = array_amt(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(5).Value = col_amt
                                    End If
                                End If
                            Else
                                DGV_Display_Vch.Rows.Add()
                                DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(0).Value = newdate
                                DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(2).Value = col_vchtype
                                DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(3).Value = col_vchno
                                DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(6).Value = col_PartyName
                                DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(7).Value = col_Narration
                                DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(10).Value = col_PartyGSTIN
                                DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(11).Value = col_GstType
                                DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(12).Value = col_State_Name
                                DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(13).Value = col_PlaceOfSupply

                                Dim col_ledname As String = ""
                                Dim col_amt As String = ""
                                Try
                                    col_ledname = ledgernameNodeAllLed.SelectSingleNode("LEDGERNAME").InnerText
                                    col_amt = ledgernameNodeAllLed.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(1).Value = col_ledname
                                If col_amt.Contains("-") Then
                                    If col_amt.Contains("=") Then
                                        Dim array_amt As String() = col_amt.Split("=")
                                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(4).Value = array_amt(1).Replace("-₹ ", "")
                                    Else
                                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(4).Value = col_amt.Replace("-", "")
                                    End If
                                Else
                                    If col_amt.Contains("=") Then
                                        Dim array_amt As String() = col_amt.Split("=")
                                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(5).Value = array_amt(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(5).Value = col_amt
                                    End If
                                End If
                            End If
                            count = count + 1
                        Next
                    Catch ex As Exception
                    End Try
                    Try
                        ' Ledger lines of item invoices sit under each inventory entry's
                        ' accounting allocations, not directly under the voucher.
                        Dim ledgerNamesInv As Xml.XmlNodeList = nodes.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                        For Each ledgernameNodeInv As Xml.XmlNode In ledgerNamesInv
                            ' Example: a voucher with two LEDGERENTRIES lines and three inventory
                            ' allocations gives five rows. The first comes from the first ledger
                            ' entry and four are added, each repeating the voucher's date, type,
                            ' number, party, narration and GST fields.
                            If count = 0 Then
                                Dim col_ledname As String = ""
                                Dim col_amt As String = ""
                                Try
                                    col_ledname = ledgernameNodeInv.SelectSingleNode("LEDGERNAME").InnerText
                                    col_amt = ledgernameNodeInv.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(1).Value = col_ledname
                                If col_amt.Contains("-") Then
                                    If col_amt.Contains("=") Then
                                        Dim array_amt As String() = col_amt.Split("=")
                                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(4).Value = array_amt(1).Replace("-₹ ", "")
                                    Else
                                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(4).Value = col_amt.Replace("-", "")
                                    End If
                                Else
                                    If col_amt.Contains("=") Then
                                        Dim array_amt As String() = col_amt.Split("=")
                                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(5).Value = array_amt(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(5).Value = col_amt
                                    End If
                                End If
                            Else
                                DGV_Display_Vch.Rows.Add()
                                DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(0).Value = newdate
                                DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(2).Value = col_vchtype
                                DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(3).Value = col_vchno
                                DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(6).Value = col_PartyName
                                DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(7).Value = col_Narration
                                DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(10).Value = col_PartyGSTIN
                                DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(11).Value = col_GstType
                                DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(12).Value = col_State_Name
                                DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(13).Value = col_PlaceOfSupply

                                Dim col_ledname As String = ""
                                Dim col_amt As String = ""
                                Try
                                    col_ledname = ledgernameNodeInv.SelectSingleNode("LEDGERNAME").InnerText
                                    col_amt = ledgernameNodeInv.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(1).Value = col_ledname
                                If col_amt.Contains("-") Then
                                    If col_amt.Contains("=") Then
                                        Dim array_amt As String() = col_amt.Split("=")
                                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(4).Value = array_amt(1).Replace("-₹ ", "")
                                    Else
                                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(4).Value = col_amt.Replace("-", "")
                                    End If
                                Else
                                    If col_amt.Contains("=") Then
                                        Dim array_amt As String() = col_amt.Split("=")
                                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(5).Value = array_amt(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(5).Value = col_amt
                                    End If
                                End If
                            End If
                            count = count + 1
                        Next
                    Catch ex As Exception
                    End Try
                Next
            Catch ex As Exception
                ' Errors that escape the per-field and per-list Trys land here, including a second
                ' failed load from the fallback file. Rows already added stay in the grid, but no
                ' sheet is written.
                GlobalVariable1.EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            ' The lookup runs when either option is ticked and always fills both column 8 and
            ' column 9. The one that is not ticked is removed from the sheet later by its header.
            If Chk_Trans_Parent_Vch.Checked = True Or Chk_Trans_PriGrp_Vch.Checked = True Then
                Try
                    ' con starts as an empty connection, so the Finally below always has an object
                    ' to close, even when neither DSN branch runs and Open fails.
                    Dim con As New Odbc.OdbcConnection
                    Dim dt As New DataTable
                    Try
                        ' The DSN is chosen by process bitness: IntPtr.Size is 4 in a 32-bit
                        ' Office process and 8 in a 64-bit one. Both names must exist as
                        ' configured DSNs on port 9000.
                        If IntPtr.Size = 4 Then
                            con = New Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                        ElseIf IntPtr.Size = 8 Then ' 64 bit systems
                            con = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                        End If
                    Catch ex As Exception
                    End Try
                    Dim str As String = ""
                    ' The loop below reads the result by position, so Name, Parent and
                    ' PrimaryGroup must stay in this order to land in columns 0, 1 and 2 of dt.
                    str = "Select $Name,$Parent,$_PrimaryGroup from ListofAllLedgers"
                    Try
                        ' The Finally closes and disposes the connection on both success and
                        ' failure; an Open or Fill error still reaches the Catch below once that
                        ' cleanup has run.
                        con.Open()
                        Dim da As New Odbc.OdbcDataAdapter(str, con)
                        da.Fill(dt)
                    Finally
                        con.Close()
                        con.Dispose()
                    End Try
                    ' Every ledger row is compared with every grid row, case-insensitively on
                    ' column 1, so the cost grows with ledgers times rows. Any ODBC failure is
                    ' reported and leaves Parent and PrimaryGroup empty.
                    For Each rows As DataRow In dt.Rows
                        For i = 0 To DGV_Display_Vch.RowCount - 1
                            ' Matching ignores case, so a ledger named "Sales A/c" matches a grid
                            ' cell holding "SALES A/C". When more than one ledger row matches the
                            ' same grid row, the one read last wins.
                            If LCase(rows.Item(0)) = LCase(DGV_Display_Vch.Rows(i).Cells(1).Value) Then
                                DGV_Display_Vch.Rows(i).Cells(8).Value = rows.Item(1)
                                DGV_Display_Vch.Rows(i).Cells(9).Value = rows.Item(2)
                            End If
                        Next
                    Next
                Catch ex As Exception
                    ' The import carries on after this message. Columns 8 and 9 stay empty and, if
                    ' their boxes are ticked, appear on the sheet as blank columns.
                    MessageBox.Show("Parent and PrimaryGroup could not be read from Tally: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Try
            End If
            ' Amount cells are reduced to digits and "." only, so separators, currency symbols and
            ' spaces go. For example "₹ 1,234.50" becomes "1234.50". For Each walks the original
            ' string while cellvalue is rebuilt.
            Try
                For i = 0 To DGV_Display_Vch.Rows.Count - 1
                    If DGV_Display_Vch.Rows(i).Cells(4).Value IsNot Nothing Then
                        DGV_Display_Vch.Rows(i).Cells(4).Value = DGV_Display_Vch.Rows(i).Cells(4).Value.ToString.Replace("-", "")
                        Dim cellvalue As String = DGV_Display_Vch.Rows(i).Cells(4).Value
                        ' The <> Nothing test is also False for an empty string, so an empty
                        ' amount is written back unchanged.
                        If cellvalue <> Nothing Then
                            For Each character In cellvalue
                                Select Case character
                                    Case ".", "0", "1", "2", "3", "4", "5", "6", "7", "8", "9"
                                    Case Else
                                        ' Replace removes every occurrence of the rejected
                                        ' character at once, so a separator used several times
                                        ' goes in one step. For example, "1,50,000.00" becomes
                                        ' "150000.00".
                                        cellvalue = cellvalue.Replace(character, String.Empty)
                                End Select
                            Next
                        End If
                        DGV_Display_Vch.Rows(i).Cells(4).Value = cellvalue
                    End If
                    ' Column 5 skips the explicit minus removal used for column 4 because the
                    ' character filter below drops "-" as well.
                    If DGV_Display_Vch.Rows(i).Cells(5).Value IsNot Nothing Then
                        Dim cellvalue As String = DGV_Display_Vch.Rows(i).Cells(5).Value
                        If cellvalue <> Nothing Then
                            For Each character In cellvalue
                                Select Case character
                                    Case ".", "0", "1", "2", "3", "4", "5", "6", "7", "8", "9"
                                    Case Else
                                        cellvalue = cellvalue.Replace(character, String.Empty)
                                End Select
                            Next
                        End If
                        DGV_Display_Vch.Rows(i).Cells(5).Value = cellvalue
                    End If
                Next
            Catch ex As Exception
            End Try

            ' These alignments only change how the grid looks on the form; the sheet gets its own
            ' alignment after the paste.
            DGV_Display_Vch.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_Display_Vch.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            ' GFName names the new sheet (471) and the activity log entry (440).
            If Rb_Details_Vch.Checked = True Then
                GlobalVariable1.GFName = "SalesRegister_Details"
            End If
            If Rb_Summary_Vch.Checked = True Then
                GlobalVariable1.GFName = "SalesRegister_Summary"
            End If
            ' The whole logging step is wrapped so that any failure in it is ignored and the sheet
            ' is still produced.
            Try
                Try
                    ' A failure to fetch the company name is ignored so that it cannot stop the
                    ' log entry.
                    GlobalVariable1.GetCompanyName()
                Catch ex As Exception
                End Try
                ' The activity log fields are copied from values gathered earlier in the run,
                ' including the request text saved in gReSecFld.
                GlobalVariable1.ALgReActualFuncName = GlobalVariable1.GFName
                GlobalVariable1.ALgReFirstFld = GlobalVariable1.gReFirstFld
                GlobalVariable1.ALgReSecFld = GlobalVariable1.gReSecFld
                ' Each workbook detail is read in its own Try, so with no active workbook the log
                ' entry is still written with whatever fields could be read.
                Try
                    GlobalVariable1.ActivityLogWrkBkName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
                Catch ex As Exception
                End Try
                Try
                    GlobalVariable1.ActivityLogWrkShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                Catch ex As Exception
                End Try
                Try
                    GlobalVariable1.ActivityLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                Catch ex As Exception
                End Try
                GlobalVariable1.ALgReintFld = "Sales - Vouchers"
                ' The log entry is written before the empty check at 459, so a run that finds no
                ' vouchers is still logged.
                GlobalVariable1.TCAAT_AddTo_Table(1)
            Catch ex As Exception
            End Try
            ' With no rows, the form closes before any sheet is added.
            If DGV_Display_Vch.RowCount = 0 Then
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("No Records meet the Criteria", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.Close()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End If

            ' Worksheets.Add activates the new sheet, so every later ActiveSheet call refers to
            ' it.
            Dim xlsheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(Before:=Missing.Value, After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim GroupBoxName As String
            GroupBoxName = GlobalVariable1.GFName
            Try
                ' If the name lookup or the rename fails, the sheet keeps the default name Excel
                ' gave it and the run continues.
                Dim ListOfSheetNames = GlobalVariable1.ListOfSheetNames(GroupBoxName)
                Globals.ThisAddIn.Application.ActiveSheet.Name = ListOfSheetNames
            Catch
            End Try
            Try
                GlobalVariable1.Delimiters()
            Catch ex As Exception
            End Try
            Dim colIndex As Integer

            ' Sheet column colIndex + 1 gets the header of grid column colIndex, so grid column 0
            ' lands in A and grid columns 4 and 5 land in E and F.
            For colIndex = 0 To (DGV_Display_Vch.Columns.Count - 1)
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, colIndex + 1) = DGV_Display_Vch.Columns(colIndex).HeaderText.ToString()
            Next
            ' xlActiveSheet holds the new sheet for the With block and is handed to releaseObject1
            ' once the paste is done.
            Dim xlActiveSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = Missing.Value
            With xlActiveSheet ' flat view
                .Range("A1", misValue).EntireRow.Font.Bold = True
                '  Copies the visible data of the DataGridView without the header
                DGV_Display_Vch.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                ' SelectAll makes every cell part of the clipboard content. The text then goes
                ' onto the system clipboard, replacing whatever the user had there, and is cleared
                ' after the paste.
                DGV_Display_Vch.SelectAll()
                Dim xS As String = TryCast(DGV_Display_Vch.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(xS, TextDataFormat.UnicodeText)
                ' The target starts at row 2 under the headers, so it spans RowCount + 1 as its
                ' last row.
                .Range("A2:" & ConvertToLetter(DGV_Display_Vch.ColumnCount) & DGV_Display_Vch.RowCount + 1, misValue).Select()
                ' Paste writes into the current selection, so the Select above decides where the
                ' grid text lands.
                .Paste()
                Clipboard.Clear()
            End With
            releaseObject1(xlActiveSheet) ' flat view

            With Globals.ThisAddIn.Application.ActiveSheet
                .Tab.ColorIndex = 33
                ' Autofit runs again further down after the header row is bolded and centred,
                ' since those changes can alter the width each column needs.
                .columns.autofit
                .UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                .UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                .Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                ' Selecting row 2 before FreezePanes freezes the header row above it.
                .Rows(2).Select()
                .Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                With .Cells(1, 1) ' flat view
                    .Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                    .EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                End With
                .columns.autofit
                ' Widths are capped at 80 and capped columns wrap, so long narrations do not
                ' stretch the sheet.
                For j = 0 To .UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1).entirecolumn.select()
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1).select()
                Next
                Try
                    ' Columns E and F hold grid columns 4 and 5, the two amounts. The optional
                    ' columns removed later (party, narration, parent, group, GST, state, place)
                    ' all sit to the right of F, so these letters stay correct after deletion.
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
                    ' Columns A, D, E and F are right-aligned, covering date, voucher number and
                    ' both amounts.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").select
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
            End With
            GlobalVariable1.FreezeHeaderRow()
            ' Details mode keeps every row as written, including rows whose amount sits only in
            ' column F.
            If Rb_Details_Vch.Checked = True Then
            ElseIf Rb_Summary_Vch.Checked = True Then
                Try
                    ' In Summary mode every row whose column E is blank is deleted, which keeps
                    ' only the rows that carry a column-4 amount. SpecialCells throws when there
                    ' are no blank cells, and the Catch turns that case into no change.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("E").SpecialCells(Excel.XlCellType.xlCellTypeBlanks).EntireRow.Delete
                Catch ex As Exception
                End Try
            End If
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                Globals.ThisAddIn.Application.ScreenUpdating = False
                ' Columns are scanned from 25 down to 1 so that deleting one does not shift the
                ' columns still to be checked. Each match uses the header text written at 482, so
                ' renaming a grid header stops that optional column from being removed.
                For i = 25 To 1 Step -1
                    If Chk_Trans_PriGrp_Vch.Checked = False Then
                        ' All seven checks run at every index, so a column shifted into position i
                        ' by a deletion earlier in the same pass is tested as well. Starting at 25
                        ' reaches every header as long as the grid has at most 25 columns.
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "PrimaryGroup" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select
                            Globals.ThisAddIn.Application.Selection.Delete
                        End If
                    End If
                    If Chk_Trans_Parent_Vch.Checked = False Then
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "Parent" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select
                            Globals.ThisAddIn.Application.Selection.Delete
                        End If
                    End If
                    If Chk_Narration_Vch.Checked = False Then
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "Narration" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select
                            Globals.ThisAddIn.Application.Selection.Delete
                        End If
                    End If
                    If Chk_PartyLedgerName_Vch.Checked = False Then
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "PartyName" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select
                            Globals.ThisAddIn.Application.Selection.Delete
                        End If
                    End If
                    If Chk_PartyGSTIN_Vch.Checked = False Then
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "PartyGSTIN" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select
                            Globals.ThisAddIn.Application.Selection.Delete
                        End If
                    End If
                    If Chk_GSTRegType_Vch.Checked = False Then
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "GST_Registration_Type" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select
                            Globals.ThisAddIn.Application.Selection.Delete
                        End If
                    End If
                    If Chk_StateName_Vch.Checked = False Then
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "State" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select
                            Globals.ThisAddIn.Application.Selection.Delete
                        End If
                    End If
                    If Chk_PlaceofSupply_Vch.Checked = False Then
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "Place_of_Supply" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select
                            Globals.ThisAddIn.Application.Selection.Delete
                        End If
                    End If
                Next
            Catch ex As Exception
            End Try

            Globals.ThisAddIn.Application.Cells(1, 1).select

            GlobalVariable1.EndProgressBar()
            Try
                ' The temporary XML file from 87 is deleted only if the fallback created it.
                If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") = True Then
                    System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If

            Catch ex As Exception
            End Try
            ' AutoFilter on A1 applies to the contiguous block that contains the header row.
            Try ' Adding Filter in Respective Sheets
                Globals.ThisAddIn.Application.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception
            End Try
            Try
                GlobalVariable1.HormoniseColName()
                GlobalVariable1.HormoniseWorksheetName()
            Catch ex As Exception
            End Try
            Try
                ' If Summary deletion or an empty import leaves the first five cells of row 2
                ' blank, the whole sheet is cleared and marked "No Records Found".
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                    ' A1:XFD1048576 covers every cell of an xlsx sheet. ClearContents empties the
                    ' values but leaves formatting, so the note sits in a formatted A1.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                End If
            Catch ex As Exception
            End Try
            If Chk_Trendlines_Vch.Checked = True Then
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' The workbook is saved before sorting, and alerts stay off so no save prompt
                ' appears.
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                Dim fileName As String = Nothing
                ' fileName holds the sheet's name, not a file name, and is used to address the
                ' same sheet in the With block below.
                fileName = Globals.ThisAddIn.Application.ActiveSheet.Name
                Dim lastRow As Integer = 0
                ' UsedRange starts at the header in row 1, so its row count equals the last used
                ' row number.
                lastRow = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                Dim RangeValue As String = ""
                RangeValue = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address
                ' Address returns absolute text such as "$A$1:$N$250", so range(1) is the
                ' bottom-right cell of the used range.
                Dim range As String() = RangeValue.Split(":")

                Dim ThirdColValue As String = ""
                ThirdColValue = CStr(range(1))
                ' The result is used as the end column of the sort range, so it must yield the
                ' column letters of the used range's last cell, for example from "$N$250".
                ThirdColValue = GlobalVariable1.REMOVEALPHA(ThirdColValue)
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                    ' Data rows from row 2 to the last used row are selected across all used
                    ' columns, which keeps the header row out of the sort.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A" & "2:" & ThirdColValue & CStr(lastRow) & "").Select()

                    With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(fileName & "")
                        .Sort.SortFields.Clear
                        ' The primary sort key is column B, the ledger, and the secondary key is
                        ' column A, the date text.
                        .Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("B2:B" & CStr(lastRow) & ""), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
                        ' Rows with equal column B values are ordered among themselves by column
                        ' A.
                        .Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("A2:A" & CStr(lastRow) & ""), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
                        With .Sort
                            .SetRange(Globals.ThisAddIn.Application.ActiveSheet.Range("A2:" & ThirdColValue & CStr(lastRow) & ""))
                            .Header = Excel.XlYesNoGuess.xlGuess
                            .MatchCase = False
                            .Orientation = Excel.Constants.xlBoth
                            .SortMethod = Excel.XlSortMethod.xlPinYin
                            .Apply
                        End With
                    End With
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").select()

                Catch ex As Exception
                End Try
            End If
            Try
                ' TL_DeleteColumn and the status flag run whether or not trendlines were
                ' requested. Only DB_TrendLines depends on the checkbox.
                TL_DeleteColumn()
                GlobalVariable1.TCAAT_TrendlineStatus = "True"
                If Chk_Trendlines_Vch.Checked = True Then
                    Try
                        ' DB_TrendLines runs first, and TrendLine_SheetName is then read from
                        ' whatever sheet is active after it returns.
                        DB_TrendLines()
                        ' The name is stored for Add_ParentAndPrimaryGroup, which switches to the
                        ' ledger sheet and needs this name to come back.
                        TrendLine_SheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                        If GlobalVariable1.DB_Trendline_ParentStatus = "True" Or GlobalVariable1.DB_Trendline_PrimaryGroupStatus = "True" Then
                            ' Parent and PrimaryGroup are added for trendlines only when the
                            ' trendline settings ask for them.
                            Add_ParentAndPrimaryGroup()
                        End If
                    Catch ex As Exception
                    End Try
                End If
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            ' The form closes before alerts and screen updating are switched back on.
            Me.Close()

            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        Catch ex As Exception
            GlobalVariable1.EndProgressBar()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            GlobalVariable1.EndProgressBar()
        End Try
    End Sub

    ''' <summary>
    ''' Adds Parent and PrimaryGroup columns at B and C of the trendline sheet by looking up each
    ''' row's column A value in the temporary ledger sheet that LedgersList creates. It then keeps
    ''' only the columns the trendline flags ask for. TrendLine_SheetName must already name the
    ''' target sheet. The lookups are turned into fixed values before the ledger sheet is deleted.
    ''' </summary>
    Private Sub Add_ParentAndPrimaryGroup()
        Dim r As Integer
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' LedgersList adds and activates its own sheet and sets LedgersListName and RCnt, which
        ' the formulas below depend on.
        Call LedgersList()
        Try
            Globals.ThisAddIn.Application.Sheets(TrendLine_SheetName).Select()
            ' The row count is taken before the column insert, which does not change it; it bounds
            ' the AutoFill and the copy below.
            r = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Select()
            ' Inserting twice at B pushes the old column B two places right and leaves B and C
            ' empty for the two lookups.
            Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
            Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
            Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Parent"
            Globals.ThisAddIn.Application.ActiveSheet.Range("C1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "PrimaryGroup"
            Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()
            ' With RCnt at 121 and the ledger sheet named All_ListofLedgers, the formula becomes
            ' =VLOOKUP(RC[-1],All_ListofLedgers!R2C1:R121C3,2,0). The row's column A value is
            ' looked up in columns A to C of that sheet, column 2 gives Parent, and the final 0
            ' asks for an exact match, so an unknown value shows #N/A.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-1]," & LedgersListName & "!R2C1:R" & RCnt & "C3,2,0)"
            Globals.ThisAddIn.Application.ActiveSheet.Range("C2").Select()
            ' From column C the same column A value is RC[-2], and column 3 of the lookup range
            ' gives PrimaryGroup.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-2]," & LedgersListName & "!R2C1:R" & RCnt & "C3,3,0)"

            Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C2").Select()
            Try
                ' An AutoFill failure is ignored and leaves the formulas only in row 2.
                Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C" & r & ""))
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C" & r & "").Select()
            ' The values must be pasted over the formulas before the ledger sheet is deleted;
            ' deleting it first would turn every lookup into a reference error.
            Globals.ThisAddIn.Application.Selection.Copy()
            Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()
            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False _
        , Transpose:=False)
            Globals.ThisAddIn.Application.CutCopyMode = False


            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' Alerts are off so deleting the ledger sheet does not ask for confirmation.
            Globals.ThisAddIn.Application.DisplayAlerts = False

            Globals.ThisAddIn.Application.Sheets(LedgersListName).Delete()
            Globals.ThisAddIn.Application.Sheets(TrendLine_SheetName).Select()
        Catch ex As Exception
            ' The same cleanup runs on failure, so the temporary ledger sheet is removed and the
            ' trendline sheet reselected.
            Globals.ThisAddIn.Application.DisplayAlerts = False

            Globals.ThisAddIn.Application.Sheets(LedgersListName).Delete()
            Globals.ThisAddIn.Application.Sheets(TrendLine_SheetName).Select()
        End Try

        Try
            ' The PrimaryGroup column stays only when its flag is the string "True". Otherwise row
            ' 1 is searched for that exact header, ignoring case, and the whole column is deleted.
            ' If the header is not found, Find returns Nothing, the Select throws, and the Catch
            ' leaves the sheet unchanged.
            If DB_Trendline_PrimaryGroupStatus = "True" Then
            Else
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                Globals.ThisAddIn.Application.Selection.Find(What:="PrimaryGroup", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, _
                             LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False _
        , SearchFormat:=False).Select()

                Dim tmpField As String = Globals.ThisAddIn.Application.Selection.Address
                ' REMOVEALPHA is relied on, as in the sort step of SalesBasic, to reduce the found
                ' cell's address to its column letters.
                tmpField = REMOVEALPHA(tmpField)
                Globals.ThisAddIn.Application.ActiveSheet.Columns("" & tmpField & ":" & tmpField & "").Delete()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
            End If
        Catch ex As Exception

        End Try

        Try
            ' Parent is handled the same way. Because each header is located by Find, an earlier
            ' deletion of the PrimaryGroup column cannot make this step hit the wrong column.
            If DB_Trendline_ParentStatus = "True" Then
            Else
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                Globals.ThisAddIn.Application.Selection.Find(What:="Parent", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, _
                             LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False _
        , SearchFormat:=False).Select()
                Dim tmpField As String = Globals.ThisAddIn.Application.Selection.Address
                tmpField = REMOVEALPHA(tmpField)
                Globals.ThisAddIn.Application.ActiveSheet.Columns("" & tmpField & ":" & tmpField & "").Delete()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
            End If
        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Loads every ledger's name, parent and primary group into a new sheet through an ADO
    ''' recordset and a QueryTable. It records the sheet's name in LedgersListName and its used row
    ''' count in RCnt for Add_ParentAndPrimaryGroup, and leaves the new sheet active.
    ''' </summary>
    Private Sub LedgersList()
        Try
            Dim querytable As Excel.QueryTable
            Dim ADOcn As Object = Nothing
            Dim RecordSet As Object = Nothing
            Dim tbl As String, j As Integer
            Dim tbColl As String
            tbl = "ListofAllLedgers"
            ' The aliases name the query's columns, but the header cells are overwritten with
            ' fixed names further down, and the lookups address columns by position.
            tbColl = "$Name as [Name], $Parent as [Parent],$_PrimaryGroup as [Primary Group]"
            Try
                ' The DSN is picked by process bitness, as in SalesBasic. Connection errors are
                ' swallowed here, so a failure shows up only if a later step that uses the
                ' connection throws; the outer Catch then just ends the progress bar.
                If IntPtr.Size = 4 Then
                    ADOcn = CreateObject("ADODB.Connection")
                    ADOcn.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    ADOcn = CreateObject("ADODB.Connection")
                    ADOcn.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
            j = 1
            Try
                RecordSet = CreateObject("ADODB.Recordset")
                ' 3 is adUseClient, a client-side cursor; in the Open call, 1 is adOpenKeyset and
                ' 3 is adLockOptimistic.
                RecordSet.CursorLocation = 3
                RecordSet.Open("Select " & tbColl & " From  " & tbl & " ", ADOcn, 1, 3)
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
            ' Sheets.Add inserts the sheet before the active one and activates it, so ActiveSheet
            ' refers to it from here on.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                ' Renaming throws when a sheet of that name already exists. The fallback appends
                ' the current millisecond, from 0 to 999, for example All_ListofLedgers_427.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "All_ListofLedgers"
                LedgersListName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = "All_ListofLedgers_" & Now.Millisecond
                LedgersListName = Globals.ThisAddIn.Application.ActiveSheet.Name
            End Try
            Try
                Delimiters()
            Catch ex As Exception
            End Try
            ' The QueryTable is attached at A1 of the new sheet and takes its rows from the
            ' recordset opened above.
            querytable = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=RecordSet, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            cDs = New Data.DataSet
            ' Refresh copies the recordset onto the sheet, with field names in row 1 and one
            ' ledger per row after it, so the connection can be closed right after.
            querytable.Refresh()
            ADOcn.Close()
            ADOcn = Nothing
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                Try
                    ' The "$" removal from the header cells runs only when msoffice holds exactly
                    ' this string.
                    If msoffice = "Excel.Application.14" Then Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart,
                                                    SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False,
                                                    SearchFormat:=False, ReplaceFormat:=False)
                Catch ex As Exception

                End Try
                ' Fixed headers replace whatever names the query produced in row 1.
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                Globals.ThisAddIn.Application.Cells(1, 3).value = "Primary_Group"
                ' The ledger sheet gets the same tab colour, alignment, frozen header row and
                ' filter as the sales sheet.
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Try
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                Catch ex As Exception
                End Try
                Try
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception
                End Try
                Try
                    ' An empty row 2 means the query returned no ledgers; the sheet is then
                    ' cleared and marked the same way as the sales sheet.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then

                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select() : Globals.ThisAddIn.Application.Selection.ClearContents()
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                    End If
                Catch ex As Exception
                End Try
                ' RCnt counts used rows including the header, so it is also the number of the last
                ' ledger row. For example, 120 ledgers give 121, and the lookup range then runs
                ' from row 2 to row 121.
                RCnt = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.DisplayAlerts = False
            Catch ex As Exception
            End Try
        Catch ex As Exception
            ' An unhandled error here only ends the progress bar. If it happens before they are
            ' set, LedgersListName and RCnt keep their earlier values.
            EndProgressBar()
        End Try
    End Sub

End Class
