' Exports the vouchers posted to each chosen ledger from Tally into a new Excel worksheet. For
' every name in Monthly_ListOfLedgers, the code escapes the name, builds an XML export request
' limited to GlobalVariable1.StartingYear and EndingYear, and fetches the reply through
' GlobalVariable1.Response_TallyRequest. Each voucher, ledger line and inventory allocation in the
' reply becomes a row of DGV_Display2. When Parent or PrimaryGroup is wanted, an ODBC query over
' all ledgers fills two more columns by case-insensitive name match. The grid is then pasted
' through the clipboard into a sheet added after the active one, formatted, trimmed of unselected
' columns and logged, and the form closes.
Imports System.Xml
Imports System.Text.RegularExpressions
Imports System.IO
Imports System.Data.Odbc

Partial Public Class Frm_ExportInventoriesVouchersFromTally
    Inherits Form
    ''' <summary>The running add-in, which this class's code reads as ThisAddIn.Application.</summary>
    Private Shared ReadOnly Property ThisAddIn As ThisAddIn
        Get
            ' Returns the same object as Globals.ThisAddIn, so ThisAddIn.Application and
            ' Globals.ThisAddIn.Application below refer to one Excel application and are used
            ' interchangeably.
            Return Globals.ThisAddIn
        End Get
    End Property

    ''' <summary>
    ''' Runs the whole export in one pass and ends by closing the form. Rows build up in
    ''' DGV_Display2 across all ledgers, and the grid is cleared only at the very end of a
    ''' successful run, so any rows already in it are pasted along with the new ones. Most errors in
    ''' a single field or line are swallowed so a partial voucher still yields a row. A failure to
    ''' reach the server or to parse a reply ends the run with a message and creates no sheet.
    ''' </summary>
    Private Sub Monthly_Transaction()

        ' Excel prompts and redraws are turned off so the later sheet and column operations run
        ' without confirmation dialogs; the outer Catch turns both back on.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try

            ' The progress bar is ended on each exit path shown here: the connection error, a
            ' parse error, the outer handler and the normal finish.
            GlobalVariable1.STartProgressBar()

            Dim TallyResponse As String = Nothing

            ' Cleared before the loop so no request text from an earlier run is left in shared
            ' state when the ledger list is empty.
            GlobalVariable1.RequestXML = Nothing

            ' Ledgers are handled one request at a time. An empty Monthly_ListOfLedgers sends
            ' nothing and leads to the No Records Found sheet further down.
            For i As Integer = 0 To Monthly_ListOfLedgers.Count - 1

                ' Ledger is a class-level field, not a local, so after the loop it still holds the
                ' escaped form of the last name processed.
                Ledger = Monthly_ListOfLedgers(i).ToString

                ' Each check below runs in turn, so every listed character found is replaced.
                If Ledger.Contains("&") = True Then
                    ' The ampersand has to be escaped before every other rule, because later rules
                    ' insert entities that begin with & (such as &apos; or &#194;). Done
                    ' afterwards, those would be escaped a second time into &amp;apos;, and the
                    ' request would name a different ledger.
                    Try
                        Ledger = Ledger.Replace("&", "&amp;")
                    Catch ex As Exception

                    End Try

                End If
                If Ledger.Contains("'") = True Then
                    Try
                        ' The apostrophe is legal inside the quoted CHILDOF value, so it is
                        ' kept (as &apos;) and the request still names this ledger.
                        Ledger = Ledger.Replace("'", "&apos;")
                    Catch ex As Exception

                    End Try


                End If
                If Ledger.Contains("""") = True Then
                    Try
                        ' Double quotes are removed, not escaped, because the name is wrapped in
                        ' double quotes inside CHILDOF. A ledger called 12" Pipes is therefore
                        ' requested as 12 Pipes.
                        Ledger = Ledger.Replace("""", "")
                    Catch ex As Exception

                    End Try

                End If
                ' Each accented letter from here on is replaced by its decimal character
                ' reference, the Unicode code point written as &#n;. For example Â, code point
                ' 194, becomes &#194;. Under the XML rules such a reference stands for the same
                ' character once the request is parsed.
                If Ledger.Contains("Â") = True Then
                    Try
                        Ledger = Ledger.Replace("Â", "&#194;")
                    Catch ex As Exception

                    End Try

                End If
                If Ledger.Contains("Ĉ") = True Then
                    Try
                        Ledger = Ledger.Replace("Ĉ", "&#264;")
                    Catch ex As Exception

                    End Try

                End If
                If Ledger.Contains("Ê") = True Then
                    Try
                        Ledger = Ledger.Replace("Ê", "&#202;")
                    Catch ex As Exception

                    End Try

                End If
                If Ledger.Contains("Ĝ") = True Then
                    Try
                        Ledger = Ledger.Replace("Ĝ", "&#284;")
                    Catch ex As Exception

                    End Try

                End If
                If Ledger.Contains("Ĥ") = True Then
                    Try
                        Ledger = Ledger.Replace("Ĥ", "&#292;")
                    Catch ex As Exception

                    End Try

                End If
                If Ledger.Contains("Î") = True Then
                    Try
                        Ledger = Ledger.Replace("Î", "&#206;")
                    Catch ex As Exception

                    End Try

                End If
                If Ledger.Contains("Ĵ") = True Then
                    Try
                        Ledger = Ledger.Replace("Ĵ", "&#308;")
                    Catch ex As Exception

                    End Try

                End If
                If Ledger.Contains("Ô") = True Then
                    Try
                        Ledger = Ledger.Replace("Ô", "&#212;")
                    Catch ex As Exception

                    End Try

                End If
                If Ledger.Contains("Ŝ") = True Then
                    Try
                        Ledger = Ledger.Replace("Ŝ", "&#348;")
                    Catch ex As Exception

                    End Try

                End If
                If Ledger.Contains("Û") = True Then
                    Try
                        Ledger = Ledger.Replace("Û", "&#219;")
                    Catch ex As Exception

                    End Try

                End If
                If Ledger.Contains("Ŵ") = True Then
                    Try
                        Ledger = Ledger.Replace("Ŵ", "&#372;")
                    Catch ex As Exception

                    End Try

                End If
                If Ledger.Contains("Ŷ") = True Then
                    Try
                        Ledger = Ledger.Replace("Ŷ", "&#374;")
                    Catch ex As Exception

                    End Try

                End If
                ' Ẑ lies outside the Latin-1 range, so its reference needs four digits: code point
                ' 7824 gives &#7824;.
                If Ledger.Contains("Ẑ") = True Then
                    Try
                        Ledger = Ledger.Replace("Ẑ", "&#7824;")
                    Catch ex As Exception

                    End Try

                End If
                ' Small letters follow the same rule with their own code points. â gives &#226;
                ' while Â gives &#194;, so letter case is kept in the request.
                If Ledger.Contains("â") = True Then
                    Try
                        Ledger = Ledger.Replace("â", "&#226;")
                    Catch ex As Exception

                    End Try

                End If
                If Ledger.Contains("ĉ") = True Then
                    Try
                        Ledger = Ledger.Replace("ĉ", "&#265;")
                    Catch ex As Exception

                    End Try

                End If
                If Ledger.Contains("ê") = True Then
                    Try
                        Ledger = Ledger.Replace("ê", "&#234;")
                    Catch ex As Exception

                    End Try

                End If
                If Ledger.Contains("ĝ") = True Then
                    Try
                        Ledger = Ledger.Replace("ĝ", "&#285;")
                    Catch ex As Exception

                    End Try

                End If
                If Ledger.Contains("ĥ") = True Then
                    Try
                        Ledger = Ledger.Replace("ĥ", "&#293;")
                    Catch ex As Exception

                    End Try

                End If
                If Ledger.Contains("î") = True Then
                    Try
                        Ledger = Ledger.Replace("î", "&#238;")
                    Catch ex As Exception

                    End Try

                End If
                If Ledger.Contains("ĵ") = True Then
                    Try
                        Ledger = Ledger.Replace("ĵ", "&#309;")
                    Catch ex As Exception

                    End Try

                End If
                If Ledger.Contains("ô") = True Then
                    Try
                        Ledger = Ledger.Replace("ô", "&#244;")
                    Catch ex As Exception

                    End Try

                End If
                If Ledger.Contains("ŝ") = True Then
                    Try
                        Ledger = Ledger.Replace("ŝ", "&#349;")
                    Catch ex As Exception

                    End Try

                End If
                If Ledger.Contains("û") = True Then
                    Try
                        Ledger = Ledger.Replace("û", "&#251;")
                    Catch ex As Exception

                    End Try

                End If
                If Ledger.Contains("ŵ") = True Then
                    Try
                        Ledger = Ledger.Replace("ŵ", "&#373;")
                    Catch ex As Exception

                    End Try

                End If
                If Ledger.Contains("ŷ") = True Then
                    Try
                        Ledger = Ledger.Replace("ŷ", "&#375;")
                    Catch ex As Exception

                    End Try

                End If
                If Ledger.Contains("ẑ") = True Then
                    Try
                        Ledger = Ledger.Replace("ẑ", "&#7825;")
                    Catch ex As Exception

                    End Try

                Else

                    Ledger = Ledger

                End If
                ' A bare < would make the request ill-formed, like a bare &.
                Ledger = Ledger.Replace("<", "&lt;")


                ' Any exception while building the request or fetching the reply ends the whole
                ' run here with a connection message. Rows gathered for earlier ledgers stay in
                ' the grid, and no sheet is created.
                Try

                    ' The envelope asks for a collection of vouchers whose CHILDOF is the quoted
                    ' ledger name, limited by SVFROMDATE and SVTODATE. StartingYear and EndingYear
                    ' are inserted as unformatted text, so whatever they hold is what the server
                    ' receives. Example: a ledger named Cash gives <CHILDOF>"Cash"</CHILDOF>.
                    GlobalVariable1.RequestXML = "<ENVELOPE>" &
                                                  "<HEADER>" &
                                                  "<VERSION>1</VERSION>" &
                                                  "<TALLYREQUEST>Export</TALLYREQUEST>" &
                                                  "<TYPE>Collection</TYPE>" &
                                                  "<ID>Vouchers of Party</ID>" &
                                                  "</HEADER>" &
                                                  "<BODY>" &
                                                  "<DESC>" &
                                                  "<STATICVARIABLES>" &
                                                  "<SVFROMDATE TYPE=""Date"">" & GlobalVariable1.StartingYear & "</SVFROMDATE>" &
                                                  "<SVTODATE TYPE=""Date"">" & GlobalVariable1.EndingYear & "</SVTODATE>" &
                                                  "<EXPLODEFLAG>Yes</EXPLODEFLAG>" &
                                                  "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" &
                                                  "</STATICVARIABLES>" &
                                                  "<TDL>" &
                                                  "<TDLMESSAGE>" &
                                                  "<COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No"">" &
                                                  "<TYPE>VOUCHERS:LEDGER</TYPE>" &
                                                  "<CHILDOF>" & """" & Ledger & """" & "</CHILDOF>" &
                                                  "<FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH>" &
                                                  "</COLLECTION>" &
                                                  "</TDLMESSAGE>" &
                                                  "</TDL>" &
                                                  "</DESC>" &
                                                  "</BODY>" &
                                                  "</ENVELOPE>"

                    Try
                        ' Each iteration overwrites this field, so after the loop it holds only
                        ' the request sent for the last ledger.
                        GlobalVariable1.gReSecFld = GlobalVariable1.RequestXML
                    Catch ex As Exception

                    End Try

                    TallyResponse = Nothing

                    ' No argument is passed, so what is sent can only come from shared state. Both
                    ' RequestXML and gReSecFld are set just above for this ledger.
                    TallyResponse = GlobalVariable1.Response_TallyRequest()

                    Try
                        ' Every question mark in the reply is deleted, including any inside names
                        ' or narrations, so such text reaches the sheet without them. If the reply
                        ' is Nothing, Replace throws, and the empty Catch leaves TallyResponse as
                        ' Nothing, which the check below then skips.
                        TallyResponse = TallyResponse.Replace("?", "")
                    Catch ex As Exception

                    End Try

                    Try
                        ' HttpReplace takes no argument and its result is not stored, so it does
                        ' not change the local TallyResponse. It runs once here and once more
                        ' after the surrounding Try.
                        HttpReplace()
                    Catch ex As Exception

                    End Try

                Catch ex As Exception
                    GlobalVariable1.EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show("Error in Tally Connection: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try

                Try
                    HttpReplace()
                Catch ex As Exception

                End Try

                ' On a String, = Nothing is also True for "". An empty reply for a ledger skips
                ' only that ledger, and the run goes on with the next one.
                If TallyResponse = Nothing Then
                    Continue For
                End If

                'String Cleaning
                Try
                    Dim input As String = TallyResponse
                    ' Drops encoded line breaks and &quot; before parsing, so InnerText carries no
                    ' newlines. The grid is later pasted as tab and newline separated text, where
                    ' an embedded newline would split one voucher row into several sheet rows.
                    Dim pattern As String = "&#13;&#10;|&#10;|&#13;|&quot;"
                    Dim replacement As String = ""
                    Dim rgx As Regex = New Regex(pattern, RegexOptions.Compiled)
                    TallyResponse = rgx.Replace(input, replacement)
                Catch ex As Exception

                End Try

                Try
                    ' Character code 5 is a control character that XML 1.0 does not allow in a
                    ' document. It is turned into a space before loading, because left in place it
                    ' would make Load throw.
                    TallyResponse = TallyResponse.Replace(Chr(5), " ")
                Catch ex As Exception

                End Try

                Try
                    Dim doc As New XmlDocument
                    ' With no resolver set, Load does not fetch any external DTD or entity that
                    ' the reply might reference.
                    doc.XmlResolver = Nothing

                    Try
                        doc.Load(New StringReader(TallyResponse))
                    Catch ex As Exception
                        ' If the reply does not parse as a string, test_Db.XML is loaded from the
                        ' PRISAREX\T_CAAT folder after GetNewXMLFile. If that load also fails, the
                        ' outer handler ends the run. The same file is deleted once the sheet is
                        ' built.
                        Call GetNewXMLFile(TallyResponse)
                        doc.Load(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\" & "test_Db.XML")
                    End Try

                    ' The absolute path selects only VOUCHER elements directly under
                    ' ENVELOPE/BODY/DATA/COLLECTION. A reply of any other shape yields an empty
                    ' list and adds no rows for this ledger.
                    Dim n1 As XmlNodeList = doc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")

                    ' Each voucher fields start as Nothing. A missing element makes
                    ' SelectSingleNode return Nothing, so .InnerText throws into an empty Catch,
                    ' leaving that field Nothing and its cell blank.
                    For Each oNode As XmlNode In n1
                        Dim VchDate As String = Nothing
                        Dim VchType As String = Nothing
                        Dim VchNumber As String = Nothing
                        Dim PartyName As String = Nothing
                        Dim Narration As String = Nothing
                        Dim POrderNo As String = Nothing
                        Dim POrderDate As String = Nothing

                        Try
                            VchType = oNode.SelectSingleNode("VOUCHERTYPENAME").InnerText
                        Catch ex As Exception

                        End Try

                        Try
                            ' Payroll and Attendance vouchers jump past all row building to
                            ' NextVoucher, so they add no rows and do not raise TotRowCnt. A
                            ' missing VOUCHERTYPENAME leaves VchType as Nothing, which matches
                            ' neither type.
                            If VchType = "Payroll" Or VchType = "Attendance" Then
                                GoTo NextVoucher
                            End If
                        Catch ex As Exception

                        End Try

                        Try
                            VchDate = oNode.SelectSingleNode("DATE").InnerText
                        Catch ex As Exception

                        End Try

                        Try
                            VchNumber = oNode.SelectSingleNode("VOUCHERNUMBER").InnerText
                        Catch ex As Exception

                        End Try

                        Try
                            PartyName = oNode.SelectSingleNode("PARTYNAME").InnerText
                        Catch ex As Exception

                        End Try

                        Try
                            Narration = oNode.SelectSingleNode("NARRATION").InnerText
                        Catch ex As Exception

                        End Try

                        Try
                            ' Only the first INVOICEORDERLIST.LIST entry is read. A voucher tied
                            ' to several orders shows just that one order number and date.
                            POrderNo = oNode.SelectSingleNode("INVOICEORDERLIST.LIST/BASICPURCHASEORDERNO").InnerText
                        Catch ex As Exception

                        End Try

                        Try
                            POrderDate = oNode.SelectSingleNode("INVOICEORDERLIST.LIST/BASICORDERDATE").InnerText
                        Catch ex As Exception

                        End Try

                        Dim PurchaseOrderDate As String = Nothing
                        Try

                            ' Dates arrive as eight digits in year, month, day order. For
                            ' POrderDate 20230415, CDate parses 15/04/2023 only as a check; its
                            ' value is overwritten at once by 15, getMonthName of 04 and 2023
                            ' joined with spaces. Shorter or missing values leave the date as
                            ' Nothing.
                            If POrderDate IsNot Nothing AndAlso POrderDate.Length >= 8 Then
                                PurchaseOrderDate = CDate(POrderDate.Substring(6, 2) & "/" & POrderDate.Substring(4, 2) & "/" & POrderDate.Substring(0, 4))
                                PurchaseOrderDate = POrderDate.Substring(6, 2) & " " & getMonthName(POrderDate.Substring(4, 2)) & " " & POrderDate.Substring(0, 4)
                            End If

                        Catch ex As Exception
                            ' If CDate rejects the day-first text, for instance under a culture
                            ' that reads the month first, the same display text is still built
                            ' here. The cell text therefore comes out the same either way.
                            PurchaseOrderDate = POrderDate.Substring(6, 2) & " " & getMonthName(POrderDate.Substring(4, 2)) & " " & POrderDate.Substring(0, 4)
                        End Try

                        Dim VchExpDate As String = Nothing
                        Try

                            ' The voucher date gets the same eight-digit conversion. VchExpDate is
                            ' written to column 0 of the voucher's first row and of every extra
                            ' row it adds.
                            If VchDate IsNot Nothing AndAlso VchDate.Length >= 8 Then
                                VchExpDate = CDate(VchDate.Substring(6, 2) & "/" & VchDate.Substring(4, 2) & "/" & VchDate.Substring(0, 4))
                                VchExpDate = VchDate.Substring(6, 2) & " " & getMonthName(VchDate.Substring(4, 2)) & " " & VchDate.Substring(0, 4)
                            End If

                        Catch ex As Exception
                            VchExpDate = VchDate.Substring(6, 2) & " " & getMonthName(VchDate.Substring(4, 2)) & " " & VchDate.Substring(0, 4)
                        End Try

                        ' LEDGERENTRIES.LIST holds the ledger lines written directly under the
                        ' voucher. The two loops after this one read ALLLEDGERENTRIES.LIST and the
                        ' inventory allocations, and all three loops share one entry counter.
                        Dim ListALedgName As XmlNodeList = oNode.SelectNodes("LEDGERENTRIES.LIST")

                        ' One row is added before any entry is read. TotRowCnt counts the rows
                        ' added for the current voucher, and Ary_TotRowCnt records 1, 2, 3 and so
                        ' on, one value per row. NextVoucher uses these values to find the
                        ' voucher's rows again.
                        DGV_Display2.Rows.Add()

                        TotRowCnt = TotRowCnt + 1

                        Ary_TotRowCnt.Add(TotRowCnt)

                        ' RowCount - 1 is the row just added, so every write in this voucher goes
                        ' to the newest row.
                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(0).Value = VchExpDate
                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(6).Value = VchType
                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(7).Value = VchNumber
                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(11).Value = PartyName
                        ' Narration is written only on a voucher's first row. Extra rows added for
                        ' further entries leave column 12 empty.
                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(12).Value = Narration
                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(13).Value = POrderNo
                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(14).Value = PurchaseOrderDate

                        'LedgerName, Amount, (DrCr..?)
                        Dim a As Integer = 0


                        ' The counter a runs across all three entry loops of this voucher. Only
                        ' the first entry found, whichever list it comes from, fills the row added
                        ' above; every later entry adds a row of its own. Example: two ledger
                        ' lines and one inventory allocation give three rows, with the allocation
                        ' on row three.
                        For Each oNode1 As XmlNode In ListALedgName

                            If a = 0 Then
                                Dim LedgName As String = ""
                                Dim LedgeAmount As String = ""
                                Try
                                    LedgName = oNode1.SelectSingleNode("LEDGERNAME").InnerText
                                    LedgeAmount = oNode1.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try
                                DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(1).Value = LedgName
                                ' The sign decides the column: an amount with a minus goes to
                                ' column 8, and one without goes to column 9. With an = sign, only
                                ' the part after the first = (and before any second one) is kept,
                                ' with the -₹ or ₹ prefix removed. Example: -1500.00 gives 1500.00
                                ' in column 8. An amount that could not be read stays empty and
                                ' lands in column 9 as an empty string.
                                If LedgeAmount.Contains("-") = True Then
                                    'Debit
                                    If LedgeAmount.Contains("=") = True Then
                                        Dim derision() As String = LedgeAmount.Split("=")
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(8).Value = derision(1).Replace("-₹ ", "")
                                    Else
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(8).Value = LedgeAmount.Replace("-", "")
                                    End If
                                Else
                                    'Credit
                                    If LedgeAmount.Contains("=") = True Then
                                        Dim derision() As String = LedgeAmount.Split("=")
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(9).Value = derision(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(9).Value = LedgeAmount
                                    End If
                                End If
                            Else
                                ' Later entries copy the voucher's date, type, number, party and
                                ' order fields onto their own row, so each row carries them;
                                ' narration is not copied.
                                DGV_Display2.Rows.Add()

                                TotRowCnt = TotRowCnt + 1

                                Ary_TotRowCnt.Add(TotRowCnt)

                                DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(0).Value = VchExpDate
                                DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(6).Value = VchType
                                DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(7).Value = VchNumber
                                DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(11).Value = PartyName
                                DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(13).Value = POrderNo
                                DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(14).Value = PurchaseOrderDate

                                Dim LedgName As String = ""
                                Dim LedgeAmount As String = ""
                                Try
                                    LedgName = oNode1.SelectSingleNode("LEDGERNAME").InnerText
                                    LedgeAmount = oNode1.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try
                                DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(1).Value = LedgName
                                If LedgeAmount.Contains("-") = True Then
                                    'Debit
                                    If LedgeAmount.Contains("=") = True Then
                                        Dim derision() As String = LedgeAmount.Split("=")
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(8).Value = derision(1).Replace("-₹ ", "")
                                    Else
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(8).Value = LedgeAmount.Replace("-", "")
                                    End If
                                Else
                                    'Credit
                                    If LedgeAmount.Contains("=") = True Then
                                        Dim derision() As String = LedgeAmount.Split("=")
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(9).Value = derision(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(9).Value = LedgeAmount
                                    End If
                                End If
                            End If

                            a = a + 1

                        Next

                        'When taking line entry wise data
                        Try
                            ' ALLLEDGERENTRIES.LIST lines also carry inventory data. Their amount
                            ' goes to the debit or credit column by the same sign rule, and the
                            ' ledger name is written to both column 1 and column 10.
                            Dim ListALedgName_Line As XmlNodeList = oNode.SelectNodes("ALLLEDGERENTRIES.LIST")

                            For Each oNode1 As XmlNode In ListALedgName_Line

                                If a = 0 Then
                                    Dim LedgName As String = ""
                                    Dim LedgeAmount As String = ""
                                    Dim ClosingQty As String = ""
                                    Dim OnlyValue As String = ""
                                    Dim OnlyClosUnit As String = ""
                                    Dim CloseUnit As String = ""
                                    Dim Rate As String = ""

                                    Try
                                        LedgName = oNode1.SelectSingleNode("LEDGERNAME").InnerText
                                        LedgeAmount = oNode1.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try
                                    DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(1).Value = LedgName
                                    If LedgeAmount.Contains("-") = True Then
                                        'Debit
                                        If LedgeAmount.Contains("=") = True Then
                                            Dim derision() As String = LedgeAmount.Split("=")
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(8).Value = derision(1).Replace("-₹ ", "")
                                        Else
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(8).Value = LedgeAmount.Replace("-", "")
                                        End If
                                    Else
                                        'Credit
                                        If LedgeAmount.Contains("=") = True Then
                                            Dim derision() As String = LedgeAmount.Split("=")
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(9).Value = derision(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(9).Value = LedgeAmount
                                        End If
                                    End If

                                    ' The three values come from the first
                                    ' INVENTORYALLOCATIONS.LIST under this line. StockItemName is
                                    ' set only when all three are found. If RATE is missing, the
                                    ' item and quantity read so far are still shown, but the
                                    ' voucher does not count as having a stock item.
                                    Try
                                        OnlyValue = oNode1.SelectSingleNode("INVENTORYALLOCATIONS.LIST/STOCKITEMNAME").InnerText
                                        OnlyClosUnit = oNode1.SelectSingleNode("INVENTORYALLOCATIONS.LIST/ACTUALQTY").InnerText
                                        Rate = oNode1.SelectSingleNode("INVENTORYALLOCATIONS.LIST/RATE").InnerText

                                        'Stock Item Name
                                        StockItemName = OnlyValue
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        ' Quantity is the first number, so "12.5 Box" gives "12.5".
                                        ' The unit is what remains after all numbers are removed, so
                                        ' "12.5 Box" gives " Box". The rate keeps its first number,
                                        ' so "250.75/Box" gives "250.75".
                                        ClosingQty = Regex.Match(OnlyClosUnit, "\d+(?:\.\d+)?").Value.ToString()
                                        CloseUnit = Regex.Replace(OnlyClosUnit, "(?:[0-9]+\.?[0-9]*|\.[0-9]+)", "")
                                        Rate = Regex.Match(Rate, "\d+(?:\.\d+)?").Value.ToString()

                                    Catch ex As Exception

                                    End Try

                                    Try
                                        ' Any unit text containing Box becomes just Box, so "
                                        ' Boxes" gives "Box". Other units keep the leading space
                                        ' left when the number is removed, so "12 Nos" gives "
                                        ' Nos".
                                        If CloseUnit.Contains("Box") = True Then
                                            CloseUnit = "Box"
                                        End If
                                    Catch ex As Exception

                                    End Try

                                    ' Column 10 repeats the ledger name; the Parent and
                                    ' PrimaryGroup lookup further down matches on column 1 only.
                                    DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(10).Value = LedgName
                                    DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(2).Value = OnlyValue
                                    DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(3).Value = ClosingQty
                                    DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(4).Value = CloseUnit
                                    DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(5).Value = Rate

                                Else
                                    ' These are the same steps as the branch above, applied to a
                                    ' fresh row for every entry after the first.
                                    DGV_Display2.Rows.Add()

                                    TotRowCnt = TotRowCnt + 1

                                    Ary_TotRowCnt.Add(TotRowCnt)

                                    DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(0).Value = VchExpDate
                                    DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(6).Value = VchType
                                    DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(7).Value = VchNumber
                                    DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(11).Value = PartyName
                                    DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(13).Value = POrderNo
                                    DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(14).Value = PurchaseOrderDate

                                    Dim LedgName As String = ""
                                    Dim LedgeAmount As String = ""
                                    Dim ClosingQty As String = ""
                                    Dim OnlyValue As String = ""
                                    Dim OnlyClosUnit As String = ""
                                    Dim CloseUnit As String = ""
                                    Dim Rate As String = ""

                                    Try
                                        LedgName = oNode1.SelectSingleNode("LEDGERNAME").InnerText
                                        LedgeAmount = oNode1.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try
                                    DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(1).Value = LedgName
                                    If LedgeAmount.Contains("-") = True Then
                                        'Debit
                                        If LedgeAmount.Contains("=") = True Then
                                            Dim derision() As String = LedgeAmount.Split("=")
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(8).Value = derision(1).Replace("-₹ ", "")
                                        Else
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(8).Value = LedgeAmount.Replace("-", "")
                                        End If
                                    Else
                                        'Credit
                                        If LedgeAmount.Contains("=") = True Then
                                            Dim derision() As String = LedgeAmount.Split("=")
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(9).Value = derision(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(9).Value = LedgeAmount
                                        End If
                                    End If

                                    Try
                                        OnlyValue = oNode1.SelectSingleNode("INVENTORYALLOCATIONS.LIST/STOCKITEMNAME").InnerText
                                        OnlyClosUnit = oNode1.SelectSingleNode("INVENTORYALLOCATIONS.LIST/ACTUALQTY").InnerText
                                        Rate = oNode1.SelectSingleNode("INVENTORYALLOCATIONS.LIST/RATE").InnerText

                                        'Stock Item Name
                                        StockItemName = OnlyValue
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        ClosingQty = Regex.Match(OnlyClosUnit, "\d+(?:\.\d+)?").Value.ToString()
                                        CloseUnit = Regex.Replace(OnlyClosUnit, "(?:[0-9]+\.?[0-9]*|\.[0-9]+)", "")
                                        Rate = Regex.Match(Rate, "\d+(?:\.\d+)?").Value.ToString()

                                    Catch ex As Exception

                                    End Try

                                    Try
                                        If CloseUnit.Contains("Box") = True Then
                                            CloseUnit = "Box"
                                        End If
                                    Catch ex As Exception

                                    End Try

                                    DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(10).Value = LedgName
                                    DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(2).Value = OnlyValue
                                    DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(3).Value = ClosingQty
                                    DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(4).Value = CloseUnit
                                    DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(5).Value = Rate
                                End If
                                a = a + 1

                            Next
                        Catch ex As Exception

                        End Try

                        Try
                            ' Accounting allocations sit inside inventory lines, so each
                            ' allocation becomes one row carrying its parent line's item,
                            ' quantity, unit and rate. An inventory line with two allocations
                            ' therefore yields two rows that repeat the same item data with
                            ' different ledgers and amounts.
                            Dim ListALInventory_Line As XmlNodeList = oNode.SelectNodes("ALLINVENTORYENTRIES.LIST")

                            Dim ListAllInventories As XmlNodeList = oNode.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                            Dim cnt As Integer = 0

                            Dim ItemName As String = ""
                            Dim ItemUnit As String = ""
                            Dim ItemClosUnit As String = ""
                            Dim ItemCloseUnit As String = ""
                            Dim ItemRate As String = ""

                            For Each oNode1 As XmlNode In ListAllInventories
                                cnt = cnt + 1

                                ' Lines other than the one holding this allocation are passed
                                ' over, and because of the Exit For below, this loop reads exactly
                                ' that one inventory line.
                                For lineIndex As Integer = 0 To ListALInventory_Line.Count - 1
                                    If ListALInventory_Line(lineIndex) IsNot oNode1.ParentNode Then Continue For
                                    ' The item fields are reset so that a lookup that fails below
                                    ' leaves blanks rather than the previous allocation's item.
                                    ItemName = ""
                                    ItemUnit = ""
                                    ItemCloseUnit = ""
                                    ItemRate = ""

                                    Try
                                        ItemName = ListALInventory_Line(lineIndex).SelectSingleNode("STOCKITEMNAME").InnerText
                                        ItemUnit = ListALInventory_Line(lineIndex).SelectSingleNode("ACTUALQTY").InnerText
                                        ItemRate = ListALInventory_Line(lineIndex).SelectSingleNode("RATE").InnerText

                                        'Stock Item Name
                                        StockItemName = ItemName
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        ' Parsing works as in the ledger-entry loop: the first
                                        ' number is the quantity (and, from RATE, the rate), and
                                        ' the number-free rest of the quantity text is the unit.
                                        ItemClosUnit = Regex.Match(ItemUnit, "\d+(?:\.\d+)?").Value.ToString()
                                        ItemCloseUnit = Regex.Replace(ItemUnit, "(?:[0-9]+\.?[0-9]*|\.[0-9]+)", "")
                                        ItemRate = Regex.Match(ItemRate, "\d+(?:\.\d+)?").Value.ToString()

                                    Catch ex As Exception

                                    End Try

                                    Try
                                        If ItemCloseUnit.Contains("Box") = True Then
                                            ItemCloseUnit = "Box"
                                        End If
                                    Catch ex As Exception

                                    End Try

                                    Exit For

                                Next

                                'LedgerName, Amount, (DrCr..?)
                                If a = 0 Then

                                    ' The ledger name and amount come from the allocation itself,
                                    ' while the item values come from its parent inventory line
                                    ' found above.
                                    Dim LedgName As String = ""
                                    Dim LedgeAmount As String = ""
                                    Try
                                        LedgName = oNode1.SelectSingleNode("LEDGERNAME").InnerText
                                        LedgeAmount = oNode1.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try
                                    DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(1).Value = LedgName
                                    ' Allocation rows put the ledger in both column 1 and column
                                    ' 10, and the item data in columns 2 to 5.
                                    DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(10).Value = LedgName
                                    DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(2).Value = ItemName
                                    DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(3).Value = ItemClosUnit
                                    DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(4).Value = ItemCloseUnit
                                    DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(5).Value = ItemRate

                                    If LedgeAmount.Contains("-") = True Then
                                        'Debit
                                        If LedgeAmount.Contains("=") = True Then
                                            Dim derision() As String = LedgeAmount.Split("=")
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(8).Value = derision(1).Replace("-₹ ", "")
                                        Else
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(8).Value = LedgeAmount.Replace("-", "")
                                        End If
                                    Else
                                        'Credit
                                        If LedgeAmount.Contains("=") = True Then
                                            Dim derision() As String = LedgeAmount.Split("=")
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(9).Value = derision(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(9).Value = LedgeAmount
                                        End If
                                    End If

                                Else
                                    DGV_Display2.Rows.Add()

                                    TotRowCnt = TotRowCnt + 1

                                    Ary_TotRowCnt.Add(TotRowCnt)

                                    DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(0).Value = VchExpDate
                                    DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(6).Value = VchType
                                    DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(7).Value = VchNumber
                                    DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(11).Value = PartyName
                                    DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(13).Value = POrderNo
                                    DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(14).Value = PurchaseOrderDate

                                    Dim LedgName As String = ""
                                    Dim LedgeAmount As String = ""
                                    Try
                                        LedgName = oNode1.SelectSingleNode("LEDGERNAME").InnerText
                                        LedgeAmount = oNode1.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try
                                    DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(1).Value = LedgName
                                    DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(10).Value = LedgName
                                    DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(2).Value = ItemName
                                    DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(3).Value = ItemClosUnit
                                    DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(4).Value = ItemCloseUnit
                                    DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(5).Value = ItemRate

                                    If LedgeAmount.Contains("-") = True Then
                                        'Debit
                                        If LedgeAmount.Contains("=") = True Then
                                            Dim derision() As String = LedgeAmount.Split("=")
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(8).Value = derision(1).Replace("-₹ ", "")
                                        Else
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(8).Value = LedgeAmount.Replace("-", "")
                                        End If
                                    Else
                                        'Credit
                                        If LedgeAmount.Contains("=") = True Then
                                            Dim derision() As String = LedgeAmount.Split("=")
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(9).Value = derision(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(9).Value = LedgeAmount
                                        End If
                                    End If

                                End If

                                a = a + 1

                            Next
                        Catch ex As Exception

                        End Try

NextVoucher:
                        Try
                            ' With only inventory transactions chosen, a voucher for which no
                            ' stock item was fully read has all its rows emptied. TotRowNo runs
                            ' over 1 to n, so RowCount - TotRowNo reaches the last n rows: with 10
                            ' rows and a voucher that added 3, rows 9, 8 and 7 are cleared. The
                            ' rows stay in the grid as blank lines.
                            If Rb_mon_OnlyInventoryTrans.Checked = True Then
                                If StockItemName = "" Then
                                    ' The loop reuses a, the entry counter, which is no longer
                                    ' needed once the voucher's rows are built.
                                    For a = 0 To Ary_TotRowCnt.Count - 1
                                        Dim TotRowNo = Ary_TotRowCnt(a)
                                        DGV_Display2.Rows(DGV_Display2.RowCount - TotRowNo).Cells(0).Value = ""
                                        DGV_Display2.Rows(DGV_Display2.RowCount - TotRowNo).Cells(1).Value = ""
                                        DGV_Display2.Rows(DGV_Display2.RowCount - TotRowNo).Cells(2).Value = ""
                                        DGV_Display2.Rows(DGV_Display2.RowCount - TotRowNo).Cells(3).Value = ""
                                        DGV_Display2.Rows(DGV_Display2.RowCount - TotRowNo).Cells(4).Value = ""
                                        DGV_Display2.Rows(DGV_Display2.RowCount - TotRowNo).Cells(5).Value = ""
                                        DGV_Display2.Rows(DGV_Display2.RowCount - TotRowNo).Cells(6).Value = ""
                                        DGV_Display2.Rows(DGV_Display2.RowCount - TotRowNo).Cells(7).Value = ""
                                        DGV_Display2.Rows(DGV_Display2.RowCount - TotRowNo).Cells(8).Value = ""
                                        DGV_Display2.Rows(DGV_Display2.RowCount - TotRowNo).Cells(9).Value = ""
                                        DGV_Display2.Rows(DGV_Display2.RowCount - TotRowNo).Cells(10).Value = ""
                                        DGV_Display2.Rows(DGV_Display2.RowCount - TotRowNo).Cells(11).Value = ""
                                        DGV_Display2.Rows(DGV_Display2.RowCount - TotRowNo).Cells(12).Value = ""
                                        DGV_Display2.Rows(DGV_Display2.RowCount - TotRowNo).Cells(13).Value = ""
                                        DGV_Display2.Rows(DGV_Display2.RowCount - TotRowNo).Cells(14).Value = ""
                                        DGV_Display2.Rows(DGV_Display2.RowCount - TotRowNo).Cells(15).Value = ""
                                        DGV_Display2.Rows(DGV_Display2.RowCount - TotRowNo).Cells(16).Value = ""
                                    Next
                                End If
                            End If
                        Catch ex As Exception

                        End Try

                        ' These three fields hold per-voucher state and are reset here, after the
                        ' blanking check. Otherwise the next voucher would inherit a stock item
                        ' name, or row numbers that point at the wrong rows.
                        StockItemName = ""

                        TotRowCnt = 0

                        Ary_TotRowCnt.Clear()

                    Next

                Catch ex As Exception
                    ' A failure while parsing a reply or building rows ends the whole run before
                    ' the group lookup and before any sheet is made.
                    GlobalVariable1.EndProgressBar()
                    MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try

            Next

            'Fetching Parent and Primary Group from tally
            If Chk_Trans_Parent2.Checked = True Or Chk_Trans_PriGrp2.Checked = True Then

                ' The lookup reads every ledger's name, parent and primary group over ODBC. It
                ' copies the last two into columns 15 and 16 of each row whose column 1 matches
                ' the name, ignoring case. Any failure, including a connection that will not open,
                ' leaves both columns empty without a message.
                Try
                    Dim oDbConnection = New OdbcConnection
                    Dim dataTableGroups As New DataTable
                    Try
                        ' The DSN follows the process's pointer size: 4 bytes means a 32-bit
                        ' process and the 32-bit DSN, and 8 bytes means the 64-bit one. Both use
                        ' port 9000 on the local machine.
                        If IntPtr.Size = 4 Then 'Is 32Bit
                            oDbConnection = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                        ElseIf IntPtr.Size = 8 Then 'Is 64Bit
                            oDbConnection = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")

                        End If
                    Catch ex As Exception

                    End Try

                    Dim dataQueryGroups = ""

                    ' $Name, $Parent and $_PrimaryGroup arrive as columns 0, 1 and 2 of the table,
                    ' which is how the match below reads them.
                    dataQueryGroups = "Select $Name,$Parent,$_PrimaryGroup from ListofAllLedgers"

                    oDbConnection.Open()
                    Try
                        Dim dataAdapterGroups = New OdbcDataAdapter(dataQueryGroups, oDbConnection)
                        dataAdapterGroups.Fill(dataTableGroups)
                    Finally
                        ' The connection is closed even when Fill throws; the exception then
                        ' reaches the outer Catch, and the lookup is skipped.
                        oDbConnection.Close()
                    End Try

                    ' Loop through each row of the DataTable
                    For Each row As DataRow In dataTableGroups.Rows
                        ' Loop through each row of the DataGridView
                        For j As Integer = 0 To DGV_Display2.RowCount - 1
                            ' Compare values from the DataTable and DataGridView
                            If LCase(row(0)) = LCase(DGV_Display2.Rows(j).Cells(1).Value) Then
                                ' Every table row is compared with every grid row, so the work
                                ' grows with ledgers times rows. A ledger name that appears on
                                ' several rows fills all of them.
                                DGV_Display2.Rows(j).Cells(15).Value = row(1)
                                DGV_Display2.Rows(j).Cells(16).Value = row(2)
                            End If
                        Next
                    Next
                Catch ex As Exception

                End Try

            End If

            Try
                ' In columns 8 and 9, every character other than a digit or a dot is removed, so
                ' "1,50,000.00 Dr" becomes "150000.00", and signs and commas disappear from both
                ' columns. Empty-string cells compare equal to Nothing, skip the character loop
                ' and are written back unchanged.
                For i = 0 To DGV_Display2.Rows.Count - 1
                    If DGV_Display2.Rows(i).Cells(8).Value IsNot Nothing Then
                        DGV_Display2.Rows(i).Cells(8).Value = DGV_Display2.Rows(i).Cells(8).Value.ToString.Replace("-", "")
                        Dim PriceValue As String = CStr(DGV_Display2.Rows(i).Cells(8).Value)
                        If PriceValue <> Nothing Then
                            ' Each disallowed character is removed everywhere it occurs the first
                            ' time it is met. The loop walks the original string, so reassigning
                            ' PriceValue does not disturb it.
                            For Each c As Char In PriceValue
                                Select Case c
                                    Case "."
                                    Case "0", "1", "2", "3", "4", "5", "6", "7", "8", "9"
                                    Case Else
                                        PriceValue = PriceValue.Replace(c, String.Empty)
                                End Select
                            Next
                        End If
                        DGV_Display2.Rows(i).Cells(8).Value = PriceValue
                    End If
                    If DGV_Display2.Rows(i).Cells(9).Value IsNot Nothing Then
                        Dim PriceValue As String = CStr(DGV_Display2.Rows(i).Cells(9).Value)
                        If PriceValue <> Nothing Then
                            For Each c As Char In PriceValue
                                Select Case c
                                    Case "."
                                    Case "0", "1", "2", "3", "4", "5", "6", "7", "8", "9"
                                    Case Else
                                        PriceValue = PriceValue.Replace(c, String.Empty)
                                End Select
                            Next
                        End If
                        DGV_Display2.Rows(i).Cells(9).Value = PriceValue
                    End If
                Next
            Catch ex As Exception

            End Try

            'alignment
            DGV_Display2.Columns(8).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_Display2.Columns(9).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            'to change the filename and heading so that excel sheet name should not be maximum 31 character
            If Rb_Details2.Checked = True Then
                GFName = "InvTrans_Extract"
            End If

            ' Whatever Rb_Details2 holds, GFName ends as InvTrans_Extract, which is copied into
            ' ALgReActualFuncName below.
            GFName = "InvTrans_Extract"

            'Added for activity log update
            Try
                ' The activity log values are read before the export sheet is added, so the
                ' workbook, sheet and path they record are those that were active when the run
                ' started.
                Try
                    GetCompanyName()
                Catch ex As Exception

                End Try

                ALgReActualFuncName = GFName
                ALgReFirstFld = gReFirstFld
                ALgReSecFld = gReSecFld
                Try
                    ActivityLogWrkBkName = ThisAddIn.Application.ActiveWorkbook.Name
                Catch ex As Exception

                End Try

                Try
                    ActivityLogWrkShtName = ThisAddIn.Application.ActiveSheet.Name
                Catch ex As Exception

                End Try

                Try
                    ActivityLogFilePath = ThisAddIn.Application.ActiveWorkbook.FullName
                Catch ex As Exception

                End Try

                ALgReintFld = "Inventory-Transactions"

                TCAAT_AddTo_Table(1) ' source of extraction 1)tally, 2)excel

            Catch ex As Exception

            End Try

            ' With no rows, an empty sheet is still added and named; the No Records Found text is
            ' written into it further down.
            If DGV_Display2.RowCount = 0 Then
                Dim NewSheet As Object
                ' Omitting the first argument of Worksheets.Add and passing the active sheet as
                ' the second puts the new sheet just after it. The new sheet then becomes the
                ' active one, which is why every later step works on ActiveSheet.
                NewSheet = ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, ThisAddIn.Application.ActiveWorkbook.Sheets(ThisAddIn.Application.ActiveSheet.name))
                Dim shtname As String = GlobalVariable1.Monthly_ShtName
                Try
                    ' The sheet is named Vch_ plus whatever ListOfSheetNames returns for
                    ' Monthly_ShtName. If the rename fails, for example because the name is taken
                    ' or exceeds Excel's length limit, Excel's default name stays.
                    Dim newname As String = ListOfSheetNames(shtname)
                    ThisAddIn.Application.ActiveSheet.Name = "Vch_" & newname
                Catch ex As Exception

                End Try
            Else
                Dim NewSheet As Object
                NewSheet = ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, ThisAddIn.Application.ActiveWorkbook.Sheets(ThisAddIn.Application.ActiveSheet.name))

                Dim shtname As String = GlobalVariable1.Monthly_ShtName

                Try

                    Dim newname As String = ListOfSheetNames(shtname)
                    ThisAddIn.Application.ActiveSheet.Name = "Vch_" & newname

                Catch ex As Exception

                End Try

                Try
                    'Call Delimiters To Enable Text_Import_Wizard'Before Activepayrollsheet.Paste
                    Delimiters()
                Catch ex As Exception

                End Try

                ' Headers are copied from the grid's HeaderText into row 1. The later steps that
                ' align or delete columns find them by this text, so renaming a grid header
                ' changes which columns those steps act on.
                For j = 0 To DGV_Display2.Columns.Count - 1
                    ThisAddIn.Application.ActiveSheet.cells(1, j + 1) = DGV_Display2.Columns(j).HeaderText.ToString()
                Next

                Dim me1 = ThisAddIn.Application.ActiveSheet
                ' rng holds Missing.Value, the COM way of leaving an argument out, so Range("A1",
                ' rng) is cell A1 alone and the bold applies to its whole row.
                Dim rng As Object = System.Reflection.Missing.Value

                With me1
                    .Range("A1", rng).EntireRow.Font.Bold = True

                    ' The data goes to Excel through the clipboard. Without header text, the
                    ' selected grid is copied as tab- and newline-separated Unicode text, which
                    ' replaces whatever the user had on the clipboard; the clipboard is cleared
                    ' again after pasting.
                    DGV_Display2.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText

                    DGV_Display2.SelectAll()

                    ' TryCast gives Nothing if no Unicode text form is present; SetText then
                    ' throws, and the outer handler reports the error.
                    Dim ClipboardText As String = TryCast(DGV_Display2.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                    Clipboard.SetText(ClipboardText, TextDataFormat.UnicodeText)

                    ' The target starts at A2, below the headers, and spans the grid's column
                    ' count and row count; with 250 rows its last row is 251.
                    .Range("A2:" & ConvertToLetter(DGV_Display2.ColumnCount) & CStr(DGV_Display2.RowCount + 1), rng).Select()

                    .Paste()

                    Clipboard.Clear()
                End With

                releaseObject1(me1)

                ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

                ThisAddIn.Application.ActiveSheet.columns.autofit()

                ' The whole used range is first aligned top and left. Later steps override the
                ' header row to centred and some columns to right-aligned.
                ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop

                ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft

                ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft

                ThisAddIn.Application.ActiveSheet.Rows(2).Select()

                ' Selecting row 2 before setting FreezePanes freezes everything above it, keeping
                ' the header row in view while scrolling.
                ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

                ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter

                ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter

                ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                ThisAddIn.Application.ActiveSheet.columns.autofit()

                'Wrap Text
                For k = 0 To ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1

                    ThisAddIn.Application.ActiveSheet.cells(1, k + 1).entirecolumn.select()
                    If ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        ThisAddIn.Application.Selection.ColumnWidth = 80
                        ThisAddIn.Application.ActiveSheet.cells(1, k + 1).entirecolumn.WrapText = True
                    End If

                    ThisAddIn.Application.ActiveSheet.cells(1, k + 1).select()
                Next k

                'Align price values to right.

                Try
                    ThisAddIn.Application.ActiveSheet.Columns("I:I").EntireColumn.Select()

                    ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception

                End Try

                Try
                    ThisAddIn.Application.ActiveSheet.Columns("J:J").EntireColumn.Select()

                    ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception

                End Try


                ThisAddIn.Application.ActiveSheet.cells(1, 1).Select()

                Try

                    ' Column A (voucher date) and columns D, E and F (quantity, unit and rate from
                    ' grid columns 3 to 5) are right-aligned. Application.Cells without a sheet
                    ' refers to the active sheet.
                    ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                    ThisAddIn.Application.Selection.entirecolumn.select()
                    ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

                    ThisAddIn.Application.Cells(1, 4).entirecolumn.select()
                    ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

                    ThisAddIn.Application.Cells(1, 5).entirecolumn.select()
                    ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

                    ThisAddIn.Application.Cells(1, 6).entirecolumn.select()
                    ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

                    ThisAddIn.Application.Cells(1, 1).select()

                Catch ex As Exception

                End Try

            End If

            FreezeHeaderRow()

            Try
                ThisAddIn.Application.ActiveSheet.Cells.Select()
                Globals.ThisAddIn.Application.ScreenUpdating = False
                '' need to arrage the right side header first and columns are fixed and remaining all
                For RowCount = 20 To 1 Step -1
                    If ThisAddIn.Application.ActiveSheet.Cells(1, RowCount).Value = "OrderDate" Then
                        ThisAddIn.Application.ActiveSheet.Columns(RowCount).Select()
                        ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                    End If

                    If ThisAddIn.Application.ActiveSheet.Cells(1, RowCount).Value = "OrderNo" Then
                        ThisAddIn.Application.ActiveSheet.Columns(RowCount).Select()
                        ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                    End If
                Next

            Catch ex As Exception

            End Try

            Try
                ThisAddIn.Application.ActiveSheet.Cells.Select()
                Globals.ThisAddIn.Application.ScreenUpdating = False

                ' Columns are scanned from right to left, so a deletion only shifts columns
                ' already checked. Scanning left to right would skip the column that moves into
                ' the deleted one's place.
                For RowCount = 20 To 1 Step -1

                    ' Parent and PrimaryGroup columns are always present on the sheet but filled
                    ' only when chosen, so unchecked options remove them here. OrderDate and
                    ' OrderNo are removed together under one option.
                    If Chk_Trans_PriGrp2.Checked = False Then
                        If ThisAddIn.Application.ActiveSheet.Cells(1, RowCount).Value = "PrimaryGroup" Then
                            ThisAddIn.Application.ActiveSheet.Columns(RowCount).Select()
                            ThisAddIn.Application.Selection.Delete
                        End If
                    End If

                    If Chk_Trans_Parent2.Checked = False Then
                        If ThisAddIn.Application.ActiveSheet.Cells(1, RowCount).Value = "Parent" Then
                            ThisAddIn.Application.ActiveSheet.Columns(RowCount).Select()
                            ThisAddIn.Application.Selection.Delete
                        End If
                    End If

                    If Chk_OrderNo2.Checked = False Then
                        'Delete Date
                        If ThisAddIn.Application.ActiveSheet.Cells(1, RowCount).Value = "OrderDate" Then
                            ThisAddIn.Application.ActiveSheet.Columns(RowCount).Select()
                            ThisAddIn.Application.Selection.Delete
                        End If

                        'Delete Number
                        If ThisAddIn.Application.ActiveSheet.Cells(1, RowCount).Value = "OrderNo" Then
                            ThisAddIn.Application.ActiveSheet.Columns(RowCount).Select()
                            ThisAddIn.Application.Selection.Delete
                        End If

                    End If

                    If Chk_Narration2.Checked = False Then
                        If ThisAddIn.Application.ActiveSheet.Cells(1, RowCount).Value = "Narration" Then
                            ThisAddIn.Application.ActiveSheet.Columns(RowCount).Select()
                            ThisAddIn.Application.Selection.Delete
                        End If
                    End If

                    If Chk_PartyLedgerName2.Checked = False Then
                        If ThisAddIn.Application.ActiveSheet.Cells(1, RowCount).Value = "PartyName" Then
                            ThisAddIn.Application.ActiveSheet.Columns(RowCount).Select()
                            ThisAddIn.Application.Selection.Delete
                        End If
                    End If

                Next

            Catch ex As Exception

            End Try

            ThisAddIn.Application.Cells(1, 1).select()

            GlobalVariable1.EndProgressBar()

            Try
                ' The fallback file test_Db.XML, written when a reply failed to parse, is removed
                ' once all ledgers are done, whether or not any run used it.
                If System.IO.File.Exists(GlobalVariable1.pfFolderPath & "\" & "PRISAREX\T_CAAT\" & "test_Db.XML") = True Then
                    System.IO.File.Delete(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\" & "test_Db.XML")
                End If
            Catch ex As Exception

            End Try

            ' Dynamic column filter
            Try
                ' AutoFilter with no arguments toggles filtering on the region around A1; on the
                ' freshly added sheet this switches the filter arrows on.
                ThisAddIn.Application.Range("A1").Select()
                ThisAddIn.Application.Selection.AutoFilter
            Catch ex As Exception

            End Try


            Try
                HormoniseColName()

                'Change the sheetname to first 0 to  first 30

                HormoniseWorksheetName()

            Catch ex As Exception

            End Try

            'No Records
            Try
                ' The message goes into A1 of the sheet added for the empty case, which has no
                ' header row.
                If (DGV_Display2.RowCount) = 0 Then
                    ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                End If

            Catch ex As Exception

            End Try


            Try
                EmpRow()

                TL_DeleteColumn()

                TL_BlankColumn()
                ' The status is set to the string "True" before the optional trend line dialog.
                ' The dialog opens modally, so the rest of this method waits until it closes.
                GlobalVariable1.TCAAT_TrendlineStatus = "True"
                If Chk_Trendlines2.Checked = True Then
                    Try
                        Dim ChartValuesForm As New Frm_Trendline
                        ChartValuesForm.ShowDialog()
                    Catch ex As Exception

                    End Try
                End If


            Catch ex As Exception

            End Try

            If Chk_Trendlines2.Checked = True Then

            Else
                ' Del_EmpCol runs only when the trend line option was not chosen.
                Del_EmpCol()
            End If

            ' Clearing the grid leaves it empty for the next run before the form closes.
            DGV_Display2.Rows.Clear()

            ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Me.Close()

        Catch ex As Exception
            GlobalVariable1.EndProgressBar()
            ' This handler catches errors outside the per-ledger handlers, such as those from
            ' sheet creation or formatting. It turns alerts and screen updating back on before
            ' showing the message.
            ThisAddIn.Application.DisplayAlerts = True

            Globals.ThisAddIn.Application.ScreenUpdating = True

            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            GlobalVariable1.EndProgressBar()
            Exit Sub
        End Try

    End Sub

End Class
