' Pulls the vouchers of each ledger in Ary_RcptPymtsCashBankLedgers from an XML export server for
' the chosen date range, and writes one row per ledger line into a new Excel worksheet. For each
' ledger the method builds an export request in GlobalVariable1.RequestXML and reads the reply
' from GlobalVariable1.Response_TallyRequest. It strips encoded line breaks, quote entities and
' control character 5 from the reply, then parses the VOUCHER nodes into the six-column grid
' DGV_DisplayExt, with amounts split by sign into columns 4 and 5. Payroll vouchers are merged by
' pay head across employees and balanced with a Salary Payable row. Once every ledger has been
' read, the grid is copied through the clipboard to a sheet named by
' GlobalVariable1.ListOfSheetNames and formatted. The sheet is then filtered so that only rows
' with a column-5 amount remain, under the heading Amount.
Imports System.IO
Imports System.Xml
Imports System.Text.RegularExpressions
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.IO.File
Imports System.IO.StringReader

Partial Public Class Frm_LedgerScrutiny_3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the whole report in one pass. Its results are the grid contents, the new worksheet and
    ''' the form fields SheetFileName and Org_SheetName. Rows from all ledgers collect in
    ''' DGV_DisplayExt and reach the sheet only once, after the ledger loop ends. Parsing failures
    ''' inside a ledger are swallowed by empty Catch blocks. A failure while building or sending a
    ''' request instead stops the method before any sheet is written.
    ''' </summary>
    Private Sub ReceiptsCashBankTransactions()
        ' DisplayAlerts False keeps Excel from raising prompts during the sheet adds, renames and
        ' deletes below. ScreenUpdating False hides the many Select calls. The outer Catch sets
        ' both back to True.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' Set only once the result sheet exists. The outer Catch reads it to choose between ending
        ' the method and falling through to the filter and column cleanup at the end.
        Dim SheetAdded As Boolean = False
        Try

            GlobalVariable1.StartProgressBar1()
            Dim ConString As String = Nothing
            ' Cleared before the loop; each ledger stores a fresh envelope here before its own
            ' call.
            GlobalVariable1.RequestXML = Nothing
            ' The grid is filled row by row below, and a DataGridView refuses Rows.Add while it is
            ' data-bound. So the data source is dropped before the old rows are cleared.
            DGV_DisplayExt.DataSource = Nothing
            DGV_DisplayExt.Rows.Clear()
            ' Each ledger gets its own request and reply. Rows from all ledgers accumulate in the
            ' same grid, in the order of this array, and go to a single sheet at the end.
            For Each item3 In Ary_RcptPymtsCashBankLedgers
                Ledger = item3.ToString
                ' The name is placed inside XML text, so "&" must become "&amp;". Double quotes
                ' are dropped, and "<" and ">" escaped, on both branches. Apostrophes are dropped
                ' only in the first, that is, only for names that also contain "&".
                If Ledger.Contains("&") Then
                    Try
                        Ledger = Ledger.Replace("&", "&amp;")
                        Ledger = Ledger.Replace("'", "")
                        Ledger = Ledger.Replace("""", "")
                        Ledger = Ledger.Replace("<", "&lt;").Replace(">", "&gt;")
                    Catch ex As Exception
                    End Try
                Else
                    Ledger = Ledger.Replace("""", "").Replace("<", "&lt;").Replace(">", "&gt;")
                End If

                Try
                    ' The request asks for an inline collection of vouchers of type
                    ' VOUCHERS:LEDGER whose CHILDOF is this ledger, limited by SVFROMDATE and
                    ' SVTODATE and returned as XML. The dates are joined from Day, Month and Year
                    ' with no zero padding and wrapped in literal quote characters, so the 5th day
                    ' of the 4th month gives "5/4/" followed by the four-digit year. The ledger
                    ' name is also wrapped in literal quotes; a quote left inside it would close
                    ' that value early.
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
                                              "<SVFROMDATE TYPE=""Date"">""" & Dtp_StartDate_Ext.Value.Day & "/" & Dtp_StartDate_Ext.Value.Month & "/" & Dtp_StartDate_Ext.Value.Year & """</SVFROMDATE>" &
                                              "<SVTODATE TYPE=""Date"">""" & Dtp_EndDate_Ext.Value.Day & "/" & Dtp_EndDate_Ext.Value.Month & "/" & Dtp_EndDate_Ext.Value.Year & """</SVTODATE>" &
                                              "<EXPLODEFLAG>Yes</EXPLODEFLAG>" &
                                              "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" &
                                              "</STATICVARIABLES>" &
                                              "<TDL>" &
                                              "<TDLMESSAGE>" &
                                              "<COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No"">" &
                                              "<TYPE>VOUCHERS:LEDGER</TYPE>" &
                                              "<CHILDOF>""" & Ledger & """</CHILDOF>" &
                                              "<FETCH>ALLLEDGERENTRIES.LIST,PARTYNAME,Narration</FETCH>" &
                                              "</COLLECTION>" &
                                              "</TDLMESSAGE>" &
                                              "</TDL>" &
                                              "</DESC>" &
                                              "</BODY>" &
                                              "</ENVELOPE>"
                    ConString = Nothing
                    ' Response_TallyRequest takes no argument. The envelope is stored in
                    ' GlobalVariable1.RequestXML before this call, so that assignment has to come
                    ' first.
                    ConString = GlobalVariable1.Response_TallyRequest()
                    Try
                        ' Every "?" in the reply is removed wherever it occurs, including inside
                        ' ledger names. On a Nothing reply this call throws, and the empty Catch
                        ' leaves ConString as Nothing.
                        ConString = ConString.Replace("?", "")
                    Catch ex As Exception
                    End Try

                    Try
                        GlobalVariable1.HttpReplace()
                    Catch ex As Exception

                    End Try


                Catch ex As Exception
                    ' Any exception while building the envelope or getting the reply ends the
                    ' whole method here. Later ledgers are not requested, no worksheet is written,
                    ' and the filter block at the end does not run.
                    GlobalVariable1.EndProgressBar()
                    MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try


                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception
                End Try
                ''' STart ProgressBar
                GlobalVariable1.STartProgressBar()

                ' Begin Processing
                If ConString = Nothing Then
                    ' VB's string "=" treats Nothing and an empty string as equal. So both a
                    ' missing and an empty reply skip to the next ledger, and this ledger adds no
                    ' rows.
                    GlobalVariable1.EndProgressBar()
                    Continue For
                End If
                Try
                    Dim input As String = ConString
                    ' The reply is cleaned as raw text before parsing. Encoded carriage returns,
                    ' line feeds and the &quot; entity are deleted outright, not replaced by
                    ' spaces, so Line1&#13;&#10;Line2 becomes Line1Line2 and quote characters
                    ' inside values disappear.
                    Dim pattern As String = "&#13;&#10;|&#10;|&#13;|&quot;"
                    Dim regex As New Regex(pattern, RegexOptions.Compiled)
                    Dim result As String = regex.Replace(input, "")
                    ConString = result
                Catch ex As Exception

                End Try

                Try

                    ' Chr(5) is a control character that XML 1.0 does not allow in a document, so
                    ' it is turned into a space before Load. ConString cannot be Nothing here,
                    ' because that case was skipped above.
                    ConString = ConString.Replace(Chr(5), " ")
                Catch ex As Exception

                End Try

                Try
                    Dim xmld As New XmlDocument
                    Try
                        ' The reply is first parsed straight from memory. If that fails,
                        ' GetNewXMLFile is handed the same text and the document is loaded from
                        ' test_Db.XML under pfFolderPath instead. If this second load also fails,
                        ' the Catch around this block drops every voucher of this ledger, but the
                        ' amount cleanup loop further down still runs.
                        xmld.Load(New StringReader(ConString))
                    Catch ex As Exception
                        GetNewXMLFile(ConString)
                        xmld.Load(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                    End Try


                    Dim xList As XmlNodeList
                    Dim xNode As XmlNode
                    ' Only VOUCHER nodes under ENVELOPE/BODY/DATA/COLLECTION are read. Because the
                    ' path is absolute, a reply laid out any other way yields an empty list and no
                    ' rows for this ledger, not an error.
                    xList = xmld.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")
                    For Each xNode In xList
                        ' Declared inside the loop, so each voucher starts with an empty type and
                        ' number and a Nothing date. Any field that is missing keeps that starting
                        ' value.
                        Dim tDate As String = ""
                        Dim VNType As String = ""
                        Dim V_No As String = ""
                        Dim convertedDate As String = Nothing
                        Try
                            ' A missing DATE or VOUCHERTYPENAME node makes SelectSingleNode return
                            ' Nothing, and InnerText then throws. The empty Catch leaves the
                            ' remaining fields empty, and such a voucher takes the non-payroll
                            ' path below.
                            tDate = xNode.SelectSingleNode("DATE").InnerText
                            VNType = xNode.SelectSingleNode("VOUCHERTYPENAME").InnerText
                            Try
                                ' A Journal voucher jumps straight to mkjv, skipping the voucher
                                ' number and the date conversion. Its rows therefore carry a
                                ' Nothing date and an empty number, and the non-payroll path
                                ' writes them like any other type.
                                If VNType = "Journal" Then
                                    GoTo mkjv
                                End If
                            Catch ex As Exception

                            End Try
                            V_No = xNode.SelectSingleNode("VOUCHERNUMBER").InnerText

                        Catch ex As Exception
                        End Try
                        Try
                            ' An empty tDate skips this block.
                            ' DATE is read as yyyyMMdd: characters 0 to 3 are the year, 4 to 5 the
                            ' month and 6 to 7 the day.
                            If tDate IsNot Nothing AndAlso tDate <> "" Then
                                ' CDate here only tests that the text reads as a date, and its
                                ' result is overwritten on the next line. The success path and the
                                ' Catch build the same text: for a DATE ending in 0405, that is
                                ' "05 " plus getMonthName("04") plus a space and the first four
                                ' characters. A DATE shorter than eight characters makes Substring
                                ' throw inside the Catch too. That exception escapes to the Catch
                                ' around the voucher loop and ends this ledger's remaining
                                ' vouchers.
                                convertedDate = CDate(tDate.Substring(6, 2) & "/" & tDate.Substring(4, 2) & "/" & tDate.Substring(0, 4))
                                convertedDate = tDate.Substring(6, 2) & " " & getMonthName(tDate.Substring(4, 2)) & " " & tDate.Substring(0, 4)
                            End If
                        Catch ex As Exception
                            convertedDate = tDate.Substring(6, 2) & " " & getMonthName(tDate.Substring(4, 2)) & " " & tDate.Substring(0, 4)
                        End Try
                        '*********************************************************************************************
                        '*********************************************************************************************
mkjv:
                        ' Reached both by normal flow and by the Journal jump. The test ignores
                        ' case, so Payroll or PAYROLL also take the payroll path, which reads pay
                        ' head allocations instead of ledger entries.
                        If LCase(VNType) = LCase("payroll") Then

                            ' Index of the first row this voucher will add. Every later search and
                            ' total in the payroll path scans only from here to the end, so rows
                            ' of earlier vouchers and ledgers are never matched or summed.
                            Dim BARows As Integer = DGV_DisplayExt.RowCount
                            Try
                                Try

                                    DGV_DisplayExt.Refresh()
                                    ' Setting ColumnCount to 6 before each Rows.Add gives the
                                    ' unbound grid its six columns on first use and changes
                                    ' nothing after that. Column 0 holds the date, 1 the ledger or
                                    ' pay head name, 2 the voucher type and 3 the voucher number.
                                    ' Column 4 holds amounts that carried a minus sign, and column
                                    ' 5 all others.
                                    DGV_DisplayExt.ColumnCount = 6
                                Catch ex As Exception
                                End Try
                                ' One row is added before any entry is read, and the first
                                ' allocation fills it; later allocations add rows of their own. If
                                ' the first employee has no allocations, this row keeps only the
                                ' date, type and number.
                                DGV_DisplayExt.Rows.Add()
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = convertedDate
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VNType
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = V_No

                                Dim xList1 As XmlNodeList
                                ' Each EMPLOYEEENTRIES.LIST is one employee, and n counts
                                ' employees. Each pay head of the first employee gets a row. For
                                ' later employees, pay heads are merged into this voucher's row of
                                ' the same name where one exists.
                                xList1 = xNode.SelectNodes("CATEGORYENTRY.LIST/EMPLOYEEENTRIES.LIST")
                                Dim n As Integer = 0
                                For Each xNode1 As XmlNode In xList1
                                    If n = 0 Then
                                        Dim xLst As XmlNodeList
                                        xLst = xNode1.SelectNodes("PAYHEADALLOCATIONS.LIST")
                                        Dim i As Integer = 0
                                        Dim LN As String = ""
                                        Dim Amt As String = ""
                                        For Each xnode_ As XmlNode In xLst
                                            If i = 0 Then
                                                Try
                                                    LN = xnode_.SelectSingleNode("PAYHEADNAME").InnerText
                                                    Amt = xnode_.SelectSingleNode("AMOUNT").InnerText

                                                Catch ex As Exception

                                                End Try
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LN
                                                ' Sign rule shared by every entry below. A text
                                                ' containing "-" goes to column 4 without the sign,
                                                ' and any other text goes to column 5. When the text
                                                ' also contains "=", only the part after the first
                                                ' "=" is kept and the "-₹ " or " ₹ " prefix is
                                                ' removed, so "x = -₹ 800.00" gives " 800.00". The
                                                ' cleanup loop strips the space later, and an empty
                                                ' amount lands in column 5 as an empty string.
                                                If Amt.Contains("-") = True Then
                                                    If Amt.Contains("=") = True Then
                                                        Dim Amt_Arry() As String = Amt.Split("=")
                                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amt_Arry(1).Replace("-₹ ", "")
                                                    Else
                                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = (Amt.Replace("-", ""))
                                                    End If
                                                Else
                                                    If Amt.Contains("=") = True Then
                                                        Dim Amt_Arry() As String = Amt.Split("=")
                                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = (Amt_Arry(1).Replace(" ₹ ", ""))
                                                    Else
                                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = (Amt)
                                                    End If
                                                End If
                                            Else
                                                ' From the second allocation on, each pay head of
                                                ' the first employee gets its own row with the same
                                                ' date, type and number, so one voucher spans
                                                ' several rows.
                                                Try
                                                    DGV_DisplayExt.Refresh()
                                                    DGV_DisplayExt.ColumnCount = 6
                                                Catch ex As Exception
                                                End Try
                                                DGV_DisplayExt.Rows.Add()
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = convertedDate
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VNType
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = V_No
                                                Try
                                                    LN = xnode_.SelectSingleNode("PAYHEADNAME").InnerText
                                                    Amt = xnode_.SelectSingleNode("AMOUNT").InnerText

                                                Catch ex As Exception

                                                End Try
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LN
                                                If Amt.Contains("-") = True Then
                                                    If Amt.Contains("=") = True Then
                                                        Dim Amt_Arry() As String = Amt.Split("=")
                                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = (Amt_Arry(1).Replace("-₹ ", ""))
                                                    Else
                                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = (Amt.Replace("-", ""))
                                                    End If
                                                Else
                                                    If Amt.Contains("=") = True Then
                                                        Dim Amt_Arry() As String = Amt.Split("=")
                                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = (Amt_Arry(1).Replace(" ₹ ", ""))
                                                    Else
                                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = (Amt)
                                                    End If
                                                End If
                                            End If
                                            i = i + 1
                                        Next
                                    Else

                                        Dim xLst As XmlNodeList
                                        xLst = xNode1.SelectNodes("PAYHEADALLOCATIONS.LIST")
                                        Dim i As Integer = 0
                                        Dim LN As String = ""
                                        Dim Amt As String = ""
                                        For Each xnode_ As XmlNode In xLst
                                            Try
                                                LN = xnode_.SelectSingleNode("PAYHEADNAME").InnerText
                                                Amt = xnode_.SelectSingleNode("AMOUNT").InnerText

                                            Catch ex As Exception

                                            End Try
                                            ' Looks for a row of this voucher already named LN,
                                            ' searching from BARows down. The first match wins,
                                            ' and GridFlag ends False only when no row matched.
                                            Dim GridFlag As Boolean = False
                                            Dim GridRowNo As Integer = 0
                                            For currentRow As Integer = BARows To DGV_DisplayExt.RowCount - 1
                                                If DGV_DisplayExt.Rows(currentRow).Cells(1).Value = LN Then
                                                    GridFlag = True
                                                    GridRowNo = currentRow
                                                    Exit For
                                                Else
                                                    GridFlag = False
                                                End If

                                            Next
                                            If GridFlag = True Then
                                                If Amt.Contains("-") = True Then
                                                    If Amt.Contains("=") = True Then
                                                        Dim Amt_Arry() As String = Amt.Split("=")
                                                        ' CDec keeps the paise of both sides. For example, a
                                                        ' cell "1000.75" plus "500.25" becomes 1501.00. The
                                                        ' cell then holds a Decimal until the cleanup loop
                                                        ' turns it into text. A value CDec cannot read
                                                        ' throws, and the Catch around the
                                                        ' payroll block skips the rest of this voucher while
                                                        ' keeping the rows already added.
                                                        DGV_DisplayExt.Rows(GridRowNo).Cells(4).Value = CDec(DGV_DisplayExt.Rows(GridRowNo).Cells(4).Value) + CDec(Amt_Arry(1).Replace("-₹ ", ""))
                                                    Else
                                                        ' CDec of an empty cell gives 0, so a pay head first
                                                        ' seen only on the other side still adds up. For
                                                        ' example, a row holding 2000.00 in column 5 that
                                                        ' meets -300.00 from a later employee gets 300 in
                                                        ' column 4 and keeps 2000.00 in column 5.
                                                        DGV_DisplayExt.Rows(GridRowNo).Cells(4).Value = CDec(DGV_DisplayExt.Rows(GridRowNo).Cells(4).Value) + CDec(Amt.Replace("-", ""))
                                                    End If
                                                Else
                                                    If Amt.Contains("=") = True Then
                                                        Dim Amt_Arry() As String = Amt.Split("=")
                                                        DGV_DisplayExt.Rows(GridRowNo).Cells(5).Value = CDec(DGV_DisplayExt.Rows(GridRowNo).Cells(5).Value) + CDec(Amt_Arry(1).Replace(" ₹ ", ""))
                                                    Else
                                                        DGV_DisplayExt.Rows(GridRowNo).Cells(5).Value = CDec(DGV_DisplayExt.Rows(GridRowNo).Cells(5).Value) + CDec(Amt)
                                                    End If
                                                End If

                                            Else
                                                ' A pay head that none of this voucher's rows
                                                ' carries yet gets a new row, filled by the same
                                                ' sign rule as above.
                                                Try
                                                    DGV_DisplayExt.Refresh()
                                                    DGV_DisplayExt.ColumnCount = 6
                                                Catch ex As Exception
                                                End Try
                                                DGV_DisplayExt.Rows.Add()
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = convertedDate
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VNType
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = V_No
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LN
                                                If Amt.Contains("-") = True Then
                                                    If Amt.Contains("=") = True Then
                                                        Dim Amt_Arry() As String = Amt.Split("=")
                                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = (Amt_Arry(1).Replace("-₹ ", ""))
                                                    Else
                                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = (Amt.Replace("-", ""))
                                                    End If
                                                Else
                                                    If Amt.Contains("=") = True Then
                                                        Dim Amt_Arry() As String = Amt.Split("=")
                                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = (Amt_Arry(1).Replace(" ₹ ", ""))
                                                    Else
                                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = (Amt)
                                                    End If
                                                End If
                                            End If
                                        Next
                                    End If
                                    n = n + 1
                                Next

                                ' A voucher that already has a row named Salary Payable, compared
                                ' without case, gets no balancing row.
                                Dim all As Boolean = False
                                For currentRow As Integer = BARows To DGV_DisplayExt.RowCount - 1
                                    If LCase(DGV_DisplayExt.Rows(currentRow).Cells(1).Value) = LCase("Salary Payable") Then
                                        all = True
                                        Exit For
                                    Else

                                    End If
                                Next
                                If all = False Then
                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 6
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows.Add()
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = convertedDate
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VNType
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = V_No
                                    ' Both totals run over every row of this voucher, including
                                    ' the empty row just added, which counts as 0. A cell whose
                                    ' text CDec cannot read, such as an empty string, throws, and
                                    ' the Catch below then leaves the voucher without the
                                    ' balancing row.
                                    Dim DGB_Amt As Decimal = 0
                                    Dim DGB_Amt1 As Decimal = 0
                                    For currentRow As Integer = BARows To DGV_DisplayExt.RowCount - 1
                                        DGB_Amt = DGB_Amt + CDec(DGV_DisplayExt.Rows(currentRow).Cells(4).Value)
                                        DGB_Amt1 = DGB_Amt1 + CDec(DGV_DisplayExt.Rows(currentRow).Cells(5).Value)
                                    Next
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = "Salary Payable"
                                    ' A negative difference goes to column 4 as a positive amount.
                                    If DGB_Amt - DGB_Amt1 < 0 Then
                                        ' Example: pay heads totalling 5000 in column 4 and 50000
                                        ' in column 5 give DGB_Amt 5000 and DGB_Amt1 50000. The
                                        ' difference is negative, so 45000 goes to column 4, and
                                        ' both columns then total 50000.
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = DGB_Amt1 - DGB_Amt
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = DGB_Amt - DGB_Amt1
                                    End If
                                    ' When the two sides already match, the balancing row would
                                    ' carry no amount, so it is removed again.
                                    If (DGB_Amt - DGB_Amt1) = 0 Then
                                        DGV_DisplayExt.Rows.RemoveAt(DGV_DisplayExt.RowCount - 1)
                                    End If
                                End If

                            Catch ex As Exception

                            End Try

                        Else
                            ' Every voucher that is not payroll, including Journal vouchers and
                            ' ones whose type could not be read, gets one row first. Its entries
                            ' then fill that row and add more rows.
                            Try

                                DGV_DisplayExt.Refresh()
                                DGV_DisplayExt.ColumnCount = 6
                            Catch ex As Exception
                            End Try
                            DGV_DisplayExt.Rows.Add()
                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = convertedDate
                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VNType
                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = V_No

                            Dim xList1 As XmlNodeList
                            ' Entries come from three lists in turn: LEDGERENTRIES.LIST,
                            ' ALLLEDGERENTRIES.LIST, and the accounting allocations under
                            ' ALLINVENTORYENTRIES.LIST. The counter n is shared and never reset
                            ' between them, so only the very first entry found in any of the three
                            ' fills the pre-added row, and every later entry adds a row. A voucher
                            ' with no entries keeps a row holding only its date, type and number.
                            xList1 = xNode.SelectNodes("LEDGERENTRIES.LIST")
                            Dim n As Integer = 0
                            For Each xNode1 As XmlNode In xList1
                                If n = 0 Then
                                    Dim LN As String = ""
                                    Dim Amt As String = ""
                                    Try
                                        ' A missing LEDGERNAME or AMOUNT makes InnerText throw,
                                        ' and the Catch keeps the empty defaults. If LEDGERNAME is
                                        ' the one missing, AMOUNT is not read at all.
                                        LN = xNode1.SelectSingleNode("LEDGERNAME").InnerText
                                        Amt = xNode1.SelectSingleNode("AMOUNT").InnerText

                                    Catch ex As Exception

                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LN
                                    If Amt.Contains("-") = True Then
                                        If Amt.Contains("=") = True Then
                                            Dim Amt_Arry() As String = Amt.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amt_Arry(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = (Amt.Replace("-", ""))
                                        End If
                                    Else
                                        If Amt.Contains("=") = True Then
                                            Dim Amt_Arry() As String = Amt.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = (Amt_Arry(1).Replace(" ₹ ", ""))
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = (Amt)
                                        End If
                                    End If
                                Else

                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 6
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows.Add()
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = convertedDate
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VNType
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = V_No
                                    Dim LN As String = ""
                                    Dim Amt As String = ""
                                    Try
                                        LN = xNode1.SelectSingleNode("LEDGERNAME").InnerText
                                        Amt = xNode1.SelectSingleNode("AMOUNT").InnerText

                                    Catch ex As Exception

                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LN
                                    If Amt.Contains("-") = True Then
                                        If Amt.Contains("=") = True Then
                                            Dim Amt_Arry() As String = Amt.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = (Amt_Arry(1).Replace("-₹ ", ""))
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = (Amt.Replace("-", ""))
                                        End If
                                    Else
                                        If Amt.Contains("=") = True Then
                                            Dim Amt_Arry() As String = Amt.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = (Amt_Arry(1).Replace(" ₹ ", ""))
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = (Amt)
                                        End If
                                    End If
                                End If
                                n = n + 1
                            Next
                            Try
                                Dim xList2 As XmlNodeList
                                xList2 = xNode.SelectNodes("ALLLEDGERENTRIES.LIST")
                                For Each xNode1 As XmlNode In xList2
                                    ' n still holds the count from LEDGERENTRIES.LIST, so this
                                    ' branch runs only when that list was empty.
                                    If n = 0 Then
                                        Dim LN As String = ""
                                        Dim Amt As String = ""
                                        Try
                                            LN = xNode1.SelectSingleNode("LEDGERNAME").InnerText
                                            Amt = xNode1.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception

                                        End Try
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LN
                                        If Amt.Contains("-") = True Then
                                            If Amt.Contains("=") = True Then
                                                Dim Amt_Arry() As String = Amt.Split("=")
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amt_Arry(1).Replace("-₹ ", "")
                                            Else
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amt.Replace("-", "")
                                            End If
                                        Else
                                            If Amt.Contains("=") = True Then
                                                Dim Amt_Arry() As String = Amt.Split("=")
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amt_Arry(1).Replace(" ₹ ", "")
                                            Else
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amt
                                            End If
                                        End If
                                    Else

                                        Try
                                            DGV_DisplayExt.Refresh()
                                            DGV_DisplayExt.ColumnCount = 6
                                        Catch ex As Exception
                                        End Try
                                        DGV_DisplayExt.Rows.Add()
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = convertedDate
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VNType
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = V_No
                                        Dim LN As String = ""
                                        Dim Amt As String = ""
                                        Try
                                            LN = xNode1.SelectSingleNode("LEDGERNAME").InnerText
                                            Amt = xNode1.SelectSingleNode("AMOUNT").InnerText

                                        Catch ex As Exception

                                        End Try
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LN
                                        If Amt.Contains("-") = True Then
                                            If Amt.Contains("=") = True Then
                                                Dim Amt_Arry() As String = Amt.Split("=")
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = (Amt_Arry(1).Replace("-₹ ", ""))
                                            Else
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = (Amt.Replace("-", ""))
                                            End If
                                        Else
                                            If Amt.Contains("=") = True Then
                                                Dim Amt_Arry() As String = Amt.Split("=")
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = (Amt_Arry(1).Replace(" ₹ ", ""))
                                            Else
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = (Amt)
                                            End If
                                        End If
                                    End If
                                    n = n + 1
                                Next
                            Catch ex As Exception

                            End Try
                            Try
                                Dim xList_InventryLat_Ledger As XmlNodeList
                                xList_InventryLat_Ledger = xNode.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")

                                For Each xNode1 As XmlNode In xList_InventryLat_Ledger
                                    ' n is 0 here only when both earlier lists were empty.
                                    If n = 0 Then
                                        Dim LN As String = ""
                                        Dim Amt As String = ""
                                        Try
                                            LN = xNode1.SelectSingleNode("LEDGERNAME").InnerText
                                            Amt = xNode1.SelectSingleNode("AMOUNT").InnerText

                                        Catch ex As Exception

                                        End Try
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LN
                                        If Amt.Contains("-") = True Then
                                            If Amt.Contains("=") = True Then
                                                Dim Amt_Arry() As String = Amt.Split("=")
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amt_Arry(1).Replace("-₹ ", "")
                                            Else
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amt.Replace("-", "")
                                            End If
                                        Else

                                            If Amt.Contains("=") = True Then
                                                Dim Amt_Arry() As String = Amt.Split("=")
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amt_Arry(1).Replace(" ₹ ", "")
                                            Else
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amt
                                            End If
                                        End If
                                    Else

                                        Try
                                            DGV_DisplayExt.Refresh()
                                            DGV_DisplayExt.ColumnCount = 6
                                        Catch ex As Exception
                                        End Try
                                        DGV_DisplayExt.Rows.Add()
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = convertedDate
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VNType
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = V_No
                                        Dim LN As String = ""
                                        Dim Amt As String = ""
                                        Try
                                            LN = xNode1.SelectSingleNode("LEDGERNAME").InnerText
                                            Amt = xNode1.SelectSingleNode("AMOUNT").InnerText

                                        Catch ex As Exception

                                        End Try
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LN
                                        If Amt.Contains("-") = True Then
                                            If Amt.Contains("=") = True Then
                                                Dim Amt_Arry() As String = Amt.Split("=")
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = (Amt_Arry(1).Replace("-₹ ", ""))
                                            Else
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = (Amt.Replace("-", ""))
                                            End If
                                        Else
                                            If Amt.Contains("=") = True Then
                                                Dim Amt_Arry() As String = Amt.Split("=")
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = (Amt_Arry(1).Replace(" ₹ ", ""))
                                            Else
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = (Amt)
                                            End If
                                        End If
                                    End If
                                    n = n + 1
                                Next
                            Catch ex As Exception

                            End Try

                        End If


                    Next

                Catch ex As Exception

                End Try

                '****************************************************
                Try
                    ' Runs after every ledger over the whole grid, not just this ledger's rows, so
                    ' earlier rows are cleaned again. That repeat changes nothing, because cleaned
                    ' text holds only digits and dots. Each amount cell is turned into text, and
                    ' every character other than 0 to 9 and "." is stripped. So " 800.00" becomes
                    ' "800.00" and "1,500.00" becomes "1500.00". Signs go too, since the column
                    ' already records the side.
                    For i = 0 To DGV_DisplayExt.Rows.Count - 1 Step 1
                        If DGV_DisplayExt.Rows(i).Cells(4).Value IsNot Nothing Then
                            DGV_DisplayExt.Rows(i).Cells(4).Value = DGV_DisplayExt.Rows(i).Cells(4).Value.ToString().Replace("-", "")
                            Dim s As String = DGV_DisplayExt.Rows(i).Cells(4).Value
                            If s IsNot Nothing Then
                                ' For Each walks the string as it was when the loop began, while
                                ' Replace removes every copy of the character at once. Reassigning
                                ' s inside the loop therefore skips no characters.
                                For Each c As Char In s
                                    Select Case c
                                        Case "0"c To "9"c, "."c
                                        Case Else
                                            s = s.Replace(c, String.Empty)
                                    End Select
                                Next
                            End If
                            DGV_DisplayExt.Rows(i).Cells(4).Value = s
                        End If
                        If DGV_DisplayExt.Rows(i).Cells(5).Value IsNot Nothing Then
                            Dim s1 As String = DGV_DisplayExt.Rows(i).Cells(5).Value
                            If s1 IsNot Nothing Then
                                For Each c As Char In s1
                                    Select Case c
                                        Case "0"c To "9"c, "."c
                                        Case Else
                                            s1 = s1.Replace(c, String.Empty)
                                    End Select
                                Next
                            End If
                            DGV_DisplayExt.Rows(i).Cells(5).Value = s1
                        End If
                    Next
                Catch ex As Exception

                End Try
                ' Right-aligns the two amount columns in the grid; the worksheet gets its own
                ' alignment later.
                DGV_DisplayExt.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                DGV_DisplayExt.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                GlobalVariable1.GFName = "RcptCashBankTrans"
                '******************************************************
mkjvnext:
            Next
            ' Set again after the loop, so GFName holds this value even when Continue For skipped
            ' every ledger.
            GlobalVariable1.GFName = "RcptCashBankTrans"
            '*************************************************
            If DGV_DisplayExt.RowCount = 0 Then

                ' No ledger produced a row. A sheet is still added after the active one and named
                ' through ListOfSheetNames, and the whole sheet range is cleared and given a
                ' single message. Bold applies to that whole selection, which includes A1. Exit
                ' Sub then skips the output, formatting and filter steps below.
                GlobalVariable1.EndProgressBar()
                Try

                    Dim excelApp As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                    Dim ShName As String = "RcptCashBankTrans"
                    Try
                        SheetFileName = GlobalVariable1.ListOfSheetNames(ShName)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
                    Catch ex As Exception
                    End Try

                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Catch ex As Exception
                End Try
                Exit Sub
            Else

            End If
            '*************************************************
            Dim excelApp1 As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            ' From here on, a failure no longer ends the method in the outer Catch. It falls
            ' through to the filter block at the end instead.
            SheetAdded = True
            Dim SheetName As String = "RcptCashBankTrans"
            Try
                ' ListOfSheetNames supplies the sheet name for the report key. If it or the rename
                ' throws, the sheet is named from SheetFileName as it stood before, with the
                ' current second (0 to 59) appended. In both cases the two form fields record the
                ' name the sheet really got.
                SheetFileName = GlobalVariable1.ListOfSheetNames(SheetName)
                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
                SheetFileName = Globals.ThisAddIn.Application.ActiveSheet.Name
                Org_SheetName = SheetFileName
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName & Now.Second
                SheetFileName = Globals.ThisAddIn.Application.ActiveSheet.Name
                Org_SheetName = SheetFileName
            End Try
            Try
                GlobalVariable1.Delimiters()
            Catch ex As Exception
            End Try

            ' Row 1 takes the grid's header texts, one per grid column starting at column A; the
            ' data itself goes in from row 2.
            For ColumnIteration As Integer = 0 To DGV_DisplayExt.Columns.Count - 1
                ' Write Column name to Excel file.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, ColumnIteration + 1) = DGV_DisplayExt.Columns(ColumnIteration).HeaderText.ToString
            Next
            Dim xlSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            With xlSheet
                .Range("A1").EntireRow.Font.Bold = True
                ' The grid's cells are copied as Unicode text without headers, which a
                ' DataGridView gives as tab-separated columns with one line per row, and pasted
                ' starting at A2. The target ends on row RowCount + 1 because row 1 holds the
                ' headers, so 120 grid rows end on row 121. This replaces whatever the user had on
                ' the clipboard, and Clear empties it afterwards.
                DGV_DisplayExt.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_DisplayExt.SelectAll()
                Dim s As String = TryCast(DGV_DisplayExt.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(s, TextDataFormat.UnicodeText)
                .Range("A2:" & GlobalVariable1.ConvertToLetter(DGV_DisplayExt.ColumnCount) & DGV_DisplayExt.RowCount + 1).Select()
                .Paste()
                Clipboard.Clear()
            End With
            releaseObject1(xlSheet)

            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select
            ' Selecting row 2 before turning on FreezePanes freezes everything above it, so the
            ' header row stays visible while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).entirerow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            ' Each used column wider than 80 is capped at 80 and set to wrap, so long text grows
            ' in height instead of width.
            For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select
            Next

            Try
                ' Right-aligns column A, then D, E and F. This runs after column A was set to left
                ' alignment above, so column A ends right-aligned.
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
            GlobalVariable1.FreezeHeaderRow()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select()
                ' E and F hold grid columns 4 and 5, the two amount sides, and get Excel's
                ' built-in Comma style.
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception
            End Try


            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Try
                ' Removes the file the fallback parse may have loaded. It is checked once, after
                ' all ledgers, not after each fallback load.
                If System.IO.File.Exists(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") = True Then
                    System.IO.File.Delete(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try

            Try
                GlobalVariable1.HormoniseColName()
                GlobalVariable1.HormoniseWorksheetName()
            Catch ex As Exception
            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

        Catch ex As Exception
            ' A failure not caught further in restores Excel's display and alert settings. Before
            ' the sheet exists, the method ends here.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            If Not SheetAdded Then
                GlobalVariable1.EndProgressBar()
                Exit Sub
            End If
        End Try
        ' This block also runs after the outer Catch once the new sheet was added, on whatever
        ' sheet is active at that point.
        Try
            GlobalVariable1.Add_Filter()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        Catch ex As Exception
        End Try


        ' The sheet was written from A1, so the used-range row count is the last data row,
        ' counting the header.
        Dim rowno As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Rows("2" & ":" & rowno & "").Select
            ' Field 6 is column F, the grid's column 5, and the criterion "=" shows only rows
            ' where F is blank. Rows 2 to rowno were selected first, and Excel deletes only the
            ' visible rows of a filtered range. So the rows that stay are those with a column-5
            ' amount.
            Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$F$" & rowno & "").AutoFilter(Field:=6, Criteria1:="=")
            Globals.ThisAddIn.Application.Selection.delete(Shift:=Excel.XlDirection.xlUp)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            Globals.ThisAddIn.Application.ActiveSheet.ShowAllData
            ' ShowAllData brings back the kept rows. Column E, holding the column-4 amounts, is
            ' then deleted, F shifts into E, and its header is renamed Amount, leaving the sheet
            ' with a single amount column.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Delete
            Globals.ThisAddIn.Application.ActiveSheet.Range("E1").Select
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Amount"
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
        Catch ex As Exception
        End Try
        ' Ends the progress bar both on the normal path and after the fall-through from the outer
        ' Catch.
        GlobalVariable1.EndProgressBar()


    End Sub

End Class
