' Builds an audit list of vouchers that have an empty narration and writes it to a new Excel
' worksheet. It sends an XML export request for the voucher collection through
' GlobalVariable1.Response_TallyRequest. It then removes characters from the reply that would stop
' XmlDocument from parsing it, and walks each VOUCHER node, dropping those that carry a narration.
' Each kept voucher becomes one or more rows in DGV_Voucher, one per ledger or pay head entry,
' with minus amounts in column 4 and other amounts in column 5. The grid is copied through the
' clipboard onto a sheet inserted after the active one, then formatted. Year bounds, folder paths
' and sheet names all come from shared fields on GlobalVariable1.
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.IO
Imports Microsoft.VisualBasic.FileIO
Imports System.ComponentModel
Imports System.Net.Http
Imports Newtonsoft.Json
Imports Newtonsoft
Imports System.Text.RegularExpressions
Imports System.Collections.ObjectModel
Imports System.Xml

Partial Public Class Frm_Audit_Exceptions
    Inherits System.Windows.Forms.Form

#Region "Transactions"

    ''' <summary>
    ''' Expects GlobalVariable1.gReMinVal, gReMaxVal and pfFolderPath to be set, and an active
    ''' workbook with an active sheet, before it runs. Rows are appended to DGV_Voucher after
    ''' whatever rows it already holds, and every one of those rows goes to the sheet. Each Exit
    ''' Sub, and the outer handler, calls EndProgressBar first, so the bar started here is always
    ''' stopped.
    ''' </summary>
    Private Sub VouchersWithNoNarrations()

        GlobalVariable1.STartProgressBar()

        Dim RowCnt As Integer 'For Row Count
        Dim ColName As Array

        Try

            Dim Response As String = Nothing
            ' Cleared so that a request from an earlier run is never reused. If neither option
            ' button is checked, it is still Nothing when the request is sent.
            GlobalVariable1.RequestXML = Nothing

            Try

                If Rb_TallyGateway.Checked = True Then

                    ' The period is given as a fixed day-and-month prefix followed by gReMinVal
                    ' for the from date, and another fixed prefix followed by gReMaxVal for the to
                    ' date. Each value sits inside literal quotes within its element. The FETCH
                    ' list names the voucher fields the reply should carry.
                    GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>List of All Sales Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=""Date"">""01/04/" + GlobalVariable1.gReMinVal + """</SVFROMDATE><SVTODATE TYPE=""Date"">""31/03/" + GlobalVariable1.gReMaxVal + """</SVTODATE></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=""List of All Sales Vouchers"" ISMODIFY=""No"" ISFIXED=""No"" ISINITIALIZE=""No"" ISOPTION=""No"" ISINTERNAL=""No""><TYPE>Voucher</TYPE><FETCH>ADDRESS.LIST,DATE,PARTYNAME,LEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY,ISOPTIONAL</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"

                ElseIf Rb_Custom.Checked = True Then

                    ' The custom option builds exactly the same request text as the gateway option
                    ' above, so the reply is read the same way whichever button is checked.
                    GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>List of All Sales Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=""Date"">""01/04/" + GlobalVariable1.gReMinVal + """</SVFROMDATE><SVTODATE TYPE=""Date"">""31/03/" + GlobalVariable1.gReMaxVal + """</SVTODATE></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=""List of All Sales Vouchers"" ISMODIFY=""No"" ISFIXED=""No"" ISINITIALIZE=""No"" ISOPTION=""No"" ISINTERNAL=""No""><TYPE>Voucher</TYPE><FETCH>ADDRESS.LIST,DATE,PARTYNAME,LEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY,ISOPTIONAL</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"

                End If

                Try
                    ' Response_TallyRequest takes no arguments. The request text is placed in the
                    ' shared fields RequestXML and gReSecFld before the call.
                    GlobalVariable1.gReSecFld = GlobalVariable1.RequestXML
                Catch ex As Exception

                End Try
                Response = Nothing
                Response = GlobalVariable1.Response_TallyRequest()

                Try
                    ' Removes every question mark from the reply. If the reply is Nothing, Replace
                    ' throws, the error is ignored here, and the Nothing check further down ends
                    ' the run.
                    Response = Response.Replace("?", "")
                Catch ex As Exception

                End Try

                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try

            Catch ex As Exception

                ' A failure while building or sending the request stops the bar, reports the
                ' connection error and restores ScreenUpdating. No sheet is added and the grid is
                ' left unchanged.
                GlobalVariable1.EndProgressBar()

                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                ' HttpReplace is called a second time outside the connection handler. Any error it
                ' raises is ignored, not reported.
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try

            ' The bar is stopped and started again here, so that parsing and sheet writing run
            ' under a fresh progress bar.
            GlobalVariable1.EndProgressBar()

            GlobalVariable1.STartProgressBar()

            Dim rrr = ""
            ' A Nothing reply ends the run quietly, with no message and no sheet.
            If Response = Nothing Then
                GlobalVariable1.EndProgressBar()
                Exit Sub
            End If

            Try
                Dim str As String = Response

                ' The encoded line breaks, quote and &#4; are removed from the raw text before
                ' parsing. A character reference to U+0004 is not allowed in XML 1.0 and would
                ' make Load fail. As a side effect, quotes and line breaks disappear from names
                ' and narrations.
                Dim ps As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;|&#4;", RegexOptions.Compiled)
                Dim SafeStr As String = ps.Replace(str, "")
                Response = SafeStr
            Catch ex As Exception
            End Try


            Try
                ' Character code 5 becomes a space rather than being removed, so text on either
                ' side of it stays separated.
                Response = Response.Replace(ChrW(5), " ")
            Catch ex As Exception

            End Try

            Try

                Dim responsexml As New XmlDocument
                Try
                    ' When the text will not parse, GetNewXMLFile is given the response and the
                    ' document is read from test_Db.XML under pfFolderPath instead. That file is
                    ' deleted once the sheet is written. If this load fails too, the outer handler
                    ' shows the error and ends the run without adding a sheet.
                    responsexml.Load(New StringReader(Response))
                Catch ex As Exception
                    GetNewXMLFile(Response)
                    responsexml.Load(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try

                Dim responseNodes As XmlNodeList
                ' The path is absolute from the document root. VOUCHER elements anywhere other
                ' than ENVELOPE/BODY/DATA/COLLECTION are not read.
                responseNodes = responsexml.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")

                For Each Vnode As XmlNode In responseNodes

                    Dim VchDate As String = ""
                    Dim VchTyp As String = ""
                    Dim VchReference As String = ""
                    Dim VchNarration As String = ""
                    Dim VchDat As String = Nothing

                    Try
                        ' SelectSingleNode returns Nothing for a missing element, and reading
                        ' InnerText then throws. The three reads share one Try, so a missing
                        ' VOUCHERTYPENAME also leaves VchReference blank, and a missing DATE
                        ' leaves all three blank.
                        VchDate = Vnode.SelectSingleNode("DATE").InnerText
                        VchTyp = Vnode.SelectSingleNode("VOUCHERTYPENAME").InnerText
                        VchReference = Vnode.SelectSingleNode("VOUCHERNUMBER").InnerText
                    Catch ex As Exception

                    End Try

                    Try
                        ' A voucher without a NARRATION element keeps the empty default and is
                        ' treated as having no narration. Encoded line breaks were stripped before
                        ' parsing, so a narration made only of them also arrives empty.
                        VchNarration = Vnode.SelectSingleNode("NARRATION").InnerText
                        VchNarration = VchNarration.Replace("&#13;&#10;", "")
                    Catch ex As Exception

                    End Try

                    Try
                        ' Only an exactly empty narration lets a voucher through. A narration of
                        ' spaces counts as present, and that voucher is skipped.
                        If VchNarration = "" Then
                        Else
                            Continue For
                        End If
                    Catch ex As Exception

                    End Try

                    Try
                        ' DATE is read as eight characters laid out as year, month, day. CDate
                        ' serves only as a check, because its result is overwritten at once.
                        ' Either way VchDat ends up as the day digits, the name getMonthName gives
                        ' for the month digits, and the four year digits, separated by spaces.
                        If VchDate IsNot Nothing AndAlso VchDate <> "" Then

                            VchDat = CDate(VchDate.Substring(6, 2) & "/" & VchDate.Substring(4, 2) & "/" & VchDate.Substring(0, 4))

                            VchDat = VchDate.Substring(6, 2) & " " & getMonthName(VchDate.Substring(4, 2)) & " " & VchDate.Substring(0, 4)

                        End If
                    Catch ex As Exception
                        ' Gives the same text when CDate rejects the date. A DATE shorter than
                        ' eight characters throws here as well, and that error reaches the
                        ' reading-vouchers handler and ends the run.
                        VchDat = VchDate.Substring(6, 2) & " " & getMonthName(VchDate.Substring(4, 2)) & " " & VchDate.Substring(0, 4)
                    End Try

                    Dim ColCnt As Integer = DGV_Voucher.Columns.Count 'For Column Count

                    ' The comparison ignores case but must match the whole type name. Only
                    ' vouchers typed exactly as payroll take the pay head path; every other type
                    ' reads its ledger entry lists.
                    If LCase(VchTyp) = LCase("payroll") Then

                        ' CI1 marks where this voucher's rows begin, because earlier vouchers may
                        ' already fill the grid. The pay head search and the balancing sums below
                        ' look only at rows from this index on.
                        Dim CI1 As Integer = DGV_Voucher.RowCount

                        Try
                            Try
                                DGV_Voucher.Refresh()
                                ' Fixes the grid at seven columns before each row is added. Cells
                                ' 0 to 6 receive the date, the ledger or pay head name, the
                                ' voucher type, the voucher number, minus amounts, other amounts
                                ' and the narration.
                                DGV_Voucher.ColumnCount = 7
                            Catch ex As Exception

                            End Try
                            DGV_Voucher.Rows.Add()
                            ' The first row of a voucher carries the narration cell. Rows added
                            ' for later entries repeat only the date, type and number.
                            DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(0).Value = VchDat
                            DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(2).Value = VchTyp
                            DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(3).Value = VchReference
                            DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(6).Value = VchNarration

                            Dim CategoryNodes As XmlNodeList
                            ' Employee entries are taken from every category under the voucher.
                            ' cnt counts employees across all categories, so only the very first
                            ' employee is laid out row by row.
                            CategoryNodes = Vnode.SelectNodes("CATEGORYENTRY.LIST/EMPLOYEEENTRIES.LIST")

                            Dim cnt As Integer = 0
                            For Each Node2 As XmlNode In CategoryNodes
                                If cnt = 0 Then

                                    Dim ledgernodes As XmlNodeList
                                    ledgernodes = Node2.SelectNodes("PAYHEADALLOCATIONS.LIST")

                                    Dim cnt2 As Integer = 0
                                    Dim ledgername As String = ""
                                    Dim ledgeramount As String = ""

                                    For Each ledgernode As XmlNode In ledgernodes

                                        ' For the first employee, the first pay head fills the
                                        ' voucher's opening row and each further pay head adds a
                                        ' row of its own.
                                        If cnt2 = 0 Then
                                            Try
                                                ledgername = ledgernode.SelectSingleNode("PAYHEADNAME").InnerText
                                                ledgeramount = ledgernode.SelectSingleNode("AMOUNT").InnerText
                                            Catch ex As Exception

                                            End Try
                                            DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(1).Value = ledgername
                                            ' A minus sign anywhere in AMOUNT sends the value to
                                            ' column 4; otherwise it goes to column 5. With an
                                            ' equals sign, only the piece after the first one is
                                            ' kept. For example, X=-₹ 250 splits into X and -₹
                                            ' 250, and removing the minus-and-currency prefix
                                            ' leaves 250.
                                            If ledgeramount.Contains("-") Then
                                                If ledgeramount.Contains("=") Then
                                                    Dim Amounts = ledgeramount.Split(New Char() {"="c})
                                                    DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(4).Value = Amounts(1).Replace("-₹ ", "")
                                                Else
                                                    ' Without an equals sign, every minus is removed.
                                                    ' For example, -1800 is stored as 1800 in column 4.
                                                    DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(4).Value = ledgeramount.Replace("-", "")
                                                End If
                                            Else
                                                If ledgeramount.Contains("=") Then
                                                    Dim Amounts = ledgeramount.Split(New Char() {"="c})
                                                    DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(5).Value = Amounts(1).Replace(" ₹ ", "")
                                                Else
                                                    DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(5).Value = ledgeramount
                                                End If
                                            End If


                                        Else
                                            Try
                                                DGV_Voucher.Refresh()
                                                DGV_Voucher.ColumnCount = 7
                                            Catch ex As Exception

                                            End Try
                                            DGV_Voucher.Rows.Add()
                                            DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(0).Value = VchDat
                                            DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(2).Value = VchTyp
                                            DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(3).Value = VchReference
                                            Try
                                                ledgername = ledgernode.SelectSingleNode("PAYHEADNAME").InnerText
                                                ledgeramount = ledgernode.SelectSingleNode("AMOUNT").InnerText
                                            Catch ex As Exception

                                            End Try
                                            DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(1).Value = ledgername
                                            If ledgeramount.Contains("-") Then
                                                If ledgeramount.Contains("=") Then
                                                    Dim Amounts = ledgeramount.Split(New Char() {"="c})
                                                    DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(4).Value = Amounts(1).Replace("-₹ ", "")
                                                Else
                                                    DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(4).Value = ledgeramount.Replace("-", "")
                                                End If
                                            Else
                                                If ledgeramount.Contains("=") Then
                                                    Dim Amounts = ledgeramount.Split(New Char() {"="c})
                                                    DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(5).Value = Amounts(1).Replace(" ₹ ", "")
                                                Else
                                                    DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(5).Value = ledgeramount
                                                End If
                                            End If

                                        End If

                                        cnt2 += 1
                                    Next

                                Else

                                    Dim ledgernodes As XmlNodeList
                                    ledgernodes = Node2.SelectNodes("PAYHEADALLOCATIONS.LIST")

                                    Dim cnt2 As Integer = 0
                                    Dim ledgername As String = ""
                                    Dim ledgeramount As String = ""

                                    For Each ledgernode As XmlNode In ledgernodes

                                        Try
                                            ' Later employees are merged into the rows built so
                                            ' far. A missing PAYHEADNAME or AMOUNT keeps the
                                            ' values read for the previous pay head, because both
                                            ' variables live outside this loop.
                                            ledgername = ledgernode.SelectSingleNode("PAYHEADNAME").InnerText
                                            ledgeramount = ledgernode.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception

                                        End Try

                                        Dim Flag As Boolean = False
                                        Dim RI1 As Integer = 0

                                        ' Looks for the first row of this voucher whose name cell
                                        ' equals the pay head name exactly. If no row matches,
                                        ' Flag ends False and a new row is added below.
                                        For i As Integer = CI1 To DGV_Voucher.RowCount - 1
                                            If DGV_Voucher.Rows(i).Cells(1).Value = ledgername Then
                                                Flag = True
                                                RI1 = i
                                                Exit For
                                            Else
                                                Flag = False
                                            End If
                                        Next

                                        If Flag = True Then
                                            If ledgeramount.Contains("-") Then
                                                If ledgeramount.Contains("=") Then
                                                    Dim Amounts = ledgeramount.Split(New Char() {"="c})
                                                    ' Adds into the matching row's own column. A cell
                                                    ' still empty counts as 0 under CDec. For example,
                                                    ' Basic holding 30000 in column 5 and a second
                                                    ' employee's Basic of 2000 leaves 32000 there,
                                                    ' stored as a Decimal rather than text.
                                                    DGV_Voucher.Rows(RI1).Cells(4).Value = CDec(DGV_Voucher.Rows(RI1).Cells(4).Value) + CDec(Amounts(1).Replace("-₹ ", ""))

                                                Else
                                                    DGV_Voucher.Rows(RI1).Cells(4).Value = CDec(DGV_Voucher.Rows(RI1).Cells(4).Value) + CDec(ledgeramount.Replace("-", ""))
                                                End If
                                            Else
                                                If ledgeramount.Contains("=") Then
                                                    Dim Amounts = ledgeramount.Split(New Char() {"="c})
                                                    DGV_Voucher.Rows(RI1).Cells(5).Value = CDec(DGV_Voucher.Rows(RI1).Cells(5).Value) + CDec(Amounts(1).Replace(" ₹ ", ""))
                                                Else
                                                    DGV_Voucher.Rows(RI1).Cells(5).Value = CDec(DGV_Voucher.Rows(RI1).Cells(5).Value) + CDec(ledgeramount)
                                                End If
                                            End If
                                        Else


                                            Try
                                                DGV_Voucher.Refresh()
                                                DGV_Voucher.ColumnCount = 7
                                            Catch ex As Exception

                                            End Try
                                            ' A pay head that no earlier employee had gets a new
                                            ' row, filled the same way as the first employee's
                                            ' rows.
                                            DGV_Voucher.Rows.Add()
                                            DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(0).Value = VchDat
                                            DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(2).Value = VchTyp
                                            DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(3).Value = VchReference
                                            DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(1).Value = ledgername
                                            If ledgeramount.Contains("-") Then
                                                If ledgeramount.Contains("=") Then
                                                    Dim Amounts = ledgeramount.Split(New Char() {"="c})
                                                    DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(4).Value = Amounts(1).Replace("-₹ ", "")
                                                Else
                                                    DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(4).Value = ledgeramount.Replace("-", "")
                                                End If
                                            Else
                                                If ledgeramount.Contains("=") Then
                                                    Dim Amounts = ledgeramount.Split(New Char() {"="c})
                                                    DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(5).Value = Amounts(1).Replace(" ₹ ", "")
                                                Else
                                                    DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(5).Value = ledgeramount
                                                End If
                                            End If
                                        End If
                                    Next
                                End If
                                cnt += 1
                            Next


                            Dim flg As Boolean = False
                            ' Checks, ignoring case, whether this voucher's rows already include a
                            ' Salary Payable line. Only when none does is a balancing line added.
                            For i As Integer = CI1 To DGV_Voucher.RowCount - 1
                                If LCase(DGV_Voucher.Rows(i).Cells(1).Value) = LCase("Salary Payable") Then
                                    flg = True
                                    Exit For
                                End If
                            Next

                            If flg = False Then
                                Try
                                    DGV_Voucher.Refresh()
                                    DGV_Voucher.ColumnCount = 7
                                Catch ex As Exception

                                End Try
                                DGV_Voucher.Rows.Add()
                                DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(0).Value = VchDat
                                DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(2).Value = VchTyp
                                DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(3).Value = VchReference
                                ' The balancing line adds column 4 into Credit and column 5 into
                                ' Debit over this voucher's rows, with the new empty row counting
                                ' as 0, and writes Credit - Debit to column 5, or Debit - Credit
                                ' to column 4 when Debit is larger. Example: column 4 holds 1800
                                ' and column 5 holds 30000 and 2000, so the line gets 30200 in
                                ' column 4. Only an exact zero result removes the row.
                                Dim Credit As Decimal = 0.0
                                Dim Debit As Decimal = 0.0
                                For i As Integer = CI1 To DGV_Voucher.RowCount - 1
                                    Credit += CDec(DGV_Voucher.Rows(i).Cells(4).Value)
                                    Debit += CDec(DGV_Voucher.Rows(i).Cells(5).Value)
                                Next
                                DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(1).Value = "Salary Payable"
                                If Credit - Debit < 0 Then
                                    DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(4).Value = Debit - Credit
                                Else
                                    DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(5).Value = Credit - Debit
                                End If
                                If Credit - Debit = 0 Then
                                    ' When the totals match exactly, no balancing line is needed,
                                    ' so the row just added is removed.
                                    DGV_Voucher.Rows.RemoveAt(DGV_Voucher.RowCount - 1)
                                End If
                            End If


                        Catch ex As Exception
                        End Try

                    Else
                        Try
                            DGV_Voucher.Refresh()

                            DGV_Voucher.ColumnCount = 7

                        Catch ex As Exception

                        End Try

                        ' Non-payroll vouchers start with one row. The first entry found in any of
                        ' the three lists below fills it.
                        DGV_Voucher.Rows.Add()
                        DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(0).Value = VchDat
                        DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(2).Value = VchTyp
                        DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(3).Value = VchReference
                        DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(6).Value = VchNarration

                        Dim ledgernodes As XmlNodeList
                        ' Only direct LEDGERENTRIES.LIST children of the voucher are read here.
                        ' The other two lists are read afterwards in a fixed order.
                        ledgernodes = Vnode.SelectNodes("LEDGERENTRIES.LIST")

                        Dim cnt As Integer = 0
                        For Each Node As XmlNode In ledgernodes
                            ' cnt carries on through all three lists, so whichever list yields the
                            ' first entry fills the opening row, and every later entry adds a row.
                            ' For example, 2 LEDGERENTRIES and 3 ALLLEDGERENTRIES give the opening
                            ' row plus 4 more.
                            If cnt = 0 Then
                                Dim ledgername As String = ""
                                Dim ledgeramount As String = ""

                                Try

                                    ledgername = Node.SelectSingleNode("LEDGERNAME").InnerText
                                    ledgeramount = Node.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try
                                DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(1).Value = ledgername
                                If ledgeramount.Contains("-") Then
                                    If ledgeramount.Contains("=") Then
                                        Dim Amounts = ledgeramount.Split(New Char() {"="c})
                                        DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(4).Value = Amounts(1).Replace("-₹ ", "")
                                    Else
                                        DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(4).Value = ledgeramount.Replace("-", "")
                                    End If
                                Else
                                    If ledgeramount.Contains("=") Then
                                        Dim Amounts = ledgeramount.Split(New Char() {"="c})
                                        DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(5).Value = Amounts(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(5).Value = ledgeramount.Replace("-", "")
                                    End If
                                End If
                            Else

                                Try
                                    DGV_Voucher.Refresh()

                                    DGV_Voucher.ColumnCount = 7

                                Catch ex As Exception

                                End Try

                                DGV_Voucher.Rows.Add()
                                DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(0).Value = VchDat
                                DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(2).Value = VchTyp
                                DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(3).Value = VchReference
                                Dim ledgername As String = ""
                                Dim ledgeramount As String = ""

                                Try
                                    ledgername = Node.SelectSingleNode("LEDGERNAME").InnerText
                                    ledgeramount = Node.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try
                                DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(1).Value = ledgername
                                If ledgeramount.Contains("-") Then
                                    If ledgeramount.Contains("=") Then
                                        Dim Amounts = ledgeramount.Split(New Char() {"="c})
                                        DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(4).Value = Amounts(1).Replace("-₹ ", "")
                                    Else
                                        DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(4).Value = ledgeramount.Replace("-", "")
                                    End If
                                Else
                                    If ledgeramount.Contains("=") Then
                                        Dim Amounts = ledgeramount.Split(New Char() {"="c})
                                        DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(5).Value = Amounts(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(5).Value = ledgeramount.Replace("-", "")
                                    End If
                                End If
                            End If
                            cnt += 1
                        Next

                        Try
                            Dim ledgernodes1 As XmlNodeList
                            ' Read after LEDGERENTRIES.LIST. Its entries become rows of their own
                            ' even when they repeat ledgers already listed for the voucher.
                            ledgernodes1 = Vnode.SelectNodes("ALLLEDGERENTRIES.LIST")

                            For Each Node As XmlNode In ledgernodes1
                                If cnt = 0 Then
                                    Dim ledgername As String = ""
                                    Dim ledgeramount As String = ""

                                    Try

                                        ledgername = Node.SelectSingleNode("LEDGERNAME").InnerText
                                        ledgeramount = Node.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try
                                    DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(1).Value = ledgername
                                    If ledgeramount.Contains("-") Then
                                        If ledgeramount.Contains("=") Then
                                            Dim Amounts = ledgeramount.Split(New Char() {"="c})
                                            DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(4).Value = Amounts(1).Replace("-₹ ", "")
                                        Else
                                            DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(4).Value = ledgeramount.Replace("-", "")
                                        End If
                                    Else
                                        If ledgeramount.Contains("=") Then
                                            Dim Amounts = ledgeramount.Split(New Char() {"="c})
                                            DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(5).Value = Amounts(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(5).Value = ledgeramount.Replace("-", "")
                                        End If
                                    End If
                                Else
                                    Try
                                        DGV_Voucher.Refresh()

                                        DGV_Voucher.ColumnCount = 7

                                    Catch ex As Exception

                                    End Try

                                    DGV_Voucher.Rows.Add()
                                    DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(0).Value = VchDat
                                    DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(2).Value = VchTyp
                                    DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(3).Value = VchReference
                                    Dim ledgername As String = ""
                                    Dim ledgeramount As String = ""

                                    Try
                                        ledgername = Node.SelectSingleNode("LEDGERNAME").InnerText
                                        ledgeramount = Node.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try
                                    DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(1).Value = ledgername
                                    If ledgeramount.Contains("-") Then
                                        If ledgeramount.Contains("=") Then
                                            Dim Amounts = ledgeramount.Split(New Char() {"="c})
                                            DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(4).Value = Amounts(1).Replace("-₹ ", "")
                                        Else
                                            DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(4).Value = ledgeramount.Replace("-", "")
                                        End If
                                    Else
                                        If ledgeramount.Contains("=") Then
                                            Dim Amounts = ledgeramount.Split(New Char() {"="c})
                                            DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(5).Value = Amounts(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(5).Value = ledgeramount.Replace("-", "")
                                        End If
                                    End If

                                End If
                                cnt += 1
                            Next
                        Catch ex As Exception

                        End Try

                        Try
                            Dim ledgernodes2 As XmlNodeList
                            ' Accounting allocations nested under inventory entries are read last.
                            ' They follow the same row and amount rules.
                            ledgernodes2 = Vnode.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")

                            For Each Node As XmlNode In ledgernodes2
                                If cnt = 0 Then
                                    Dim ledgername As String = ""
                                    Dim ledgeramount As String = ""

                                    Try

                                        ledgername = Node.SelectSingleNode("LEDGERNAME").InnerText
                                        ledgeramount = Node.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try
                                    DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(1).Value = ledgername
                                    If ledgeramount.Contains("-") Then
                                        If ledgeramount.Contains("=") Then
                                            Dim Amounts = ledgeramount.Split(New Char() {"="c})
                                            DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(4).Value = Amounts(1).Replace("-₹ ", "")
                                        Else
                                            DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(4).Value = ledgeramount.Replace("-", "")
                                        End If
                                    Else
                                        If ledgeramount.Contains("=") Then
                                            Dim Amounts = ledgeramount.Split(New Char() {"="c})
                                            DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(5).Value = Amounts(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(5).Value = ledgeramount.Replace("-", "")
                                        End If
                                    End If
                                Else
                                    Try
                                        DGV_Voucher.Refresh()

                                        DGV_Voucher.ColumnCount = 7

                                    Catch ex As Exception

                                    End Try

                                    DGV_Voucher.Rows.Add()
                                    DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(0).Value = VchDat
                                    DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(2).Value = VchTyp
                                    DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(3).Value = VchReference
                                    Dim ledgername As String = ""
                                    Dim ledgeramount As String = ""

                                    Try
                                        ledgername = Node.SelectSingleNode("LEDGERNAME").InnerText
                                        ledgeramount = Node.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try
                                    DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(1).Value = ledgername
                                    If ledgeramount.Contains("-") Then
                                        If ledgeramount.Contains("=") Then
                                            Dim Amounts = ledgeramount.Split(New Char() {"="c})
                                            DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(4).Value = Amounts(1).Replace("-₹ ", "")
                                        Else
                                            DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(4).Value = ledgeramount.Replace("-", "")
                                        End If
                                    Else
                                        If ledgeramount.Contains("=") Then
                                            Dim Amounts = ledgeramount.Split(New Char() {"="c})
                                            DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(5).Value = Amounts(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(5).Value = ledgeramount.Replace("-", "")
                                        End If
                                    End If
                                End If
                                cnt += 1
                            Next
                        Catch ex As Exception

                        End Try
                    End If

                Next

            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                ' Any error escaping the voucher loop, including a second failed Load, reports the
                ' error and ends the run. Rows already added stay in the grid.
                MessageBox.Show("Error in reading vouchers: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Try

                ' Each amount cell is cleaned down to digits and dots. Amounts summed as Decimals
                ' in the payroll path are turned back into text in the process.
                For Row = 0 To DGV_Voucher.Rows.Count - 1

                    If DGV_Voucher.Rows(Row).Cells(4).Value IsNot Nothing Then

                        ' Column 4 loses its minus signs first. Then every other character that is
                        ' not a digit or a dot is removed.
                        DGV_Voucher.Rows(Row).Cells(4).Value = DGV_Voucher.Rows(Row).Cells(4).Value.ToString.Replace("-", "")

                        Dim value As String = DGV_Voucher.Rows(Row).Cells(4).Value

                        If value Is Nothing Then

                        ElseIf value = vbNullString Then

                        Else
                            ' The loop walks the original string, while each Replace removes every
                            ' copy of that character from value. For example, 1,800.50 becomes
                            ' 1800.50.
                            For Each c As Char In value
                                Select Case c
                                    Case "0"c To "9"c
                                    Case "."c

                                    Case Else
                                        value = value.Replace(c, String.Empty)

                                End Select
                            Next
                        End If
                        DGV_Voucher.Rows(Row).Cells(4).Value = value
                    End If


                    ' Column 5 has no separate minus step, but the filter drops "-" too.
                    If DGV_Voucher.Rows(Row).Cells(5).Value IsNot Nothing Then

                        ' The same filter is applied to column 5. For example, -250 becomes 250.
                        Dim value As String = DGV_Voucher.Rows(Row).Cells(5).Value

                        If value Is Nothing Then

                        ElseIf value = vbNullString Then

                        Else
                            For Each c As Char In value
                                Select Case c
                                    Case "0"c To "9"c
                                    Case "."c

                                    Case Else
                                        value = value.Replace(c, String.Empty)

                                End Select
                            Next
                        End If
                        DGV_Voucher.Rows(Row).Cells(5).Value = value
                    End If

                Next

            Catch ex As Exception

            End Try

            ' Right-aligns the two amount columns in the grid itself; the sheet gets its own
            ' alignment further down.
            DGV_Voucher.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_Voucher.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            ' Sets the shared key for this report, which other code may read after this method.
            GlobalVariable1.GFName = "TV_VchWithNoNarration"

            If DGV_Voucher.RowCount = 0 Then

                GlobalVariable1.EndProgressBar()

                Try
                    ' Inserts the new sheet after the active one, and the new sheet becomes
                    ' active. All the ActiveSheet calls below therefore act on it.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(System.Reflection.Missing.Value, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                    Try
                        SheetFileName = GlobalVariable1.ListOfSheetNames("TV_VchWithNoNarration")
                        ' The sheet is named Vch_ followed by the name ListOfSheetNames returns.
                        ' If the rename fails, for example because the name is already in use, the
                        ' sheet keeps its default name and the message is still written.
                        Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
                    Catch ex As Exception

                    End Try
                    ' Selects the whole sheet, so the bold setting below applies to every cell,
                    ' not just the message.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()

                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception

                End Try
                ' Ends here, before the fallback test_Db.XML deletion further down, so a file
                ' written by GetNewXMLFile during this run is left in place.
                Exit Sub

            End If

            ' Unlike the no-records path, this Add is not wrapped. If it fails, the outer handler
            ' reports the error and no data is written.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(System.Reflection.Missing.Value, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

            Try
                SheetFileName = GlobalVariable1.ListOfSheetNames("TV_VchWithNoNarration")
                Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
                ' tabname stores the name from ListOfSheetNames with a dollar sign and without the
                ' Vch_ prefix; it is shared state for other code.
                GlobalVariable1.tabname = SheetFileName & "$"
            Catch ex As Exception

            End Try

            Try
                GlobalVariable1.Delimiters()
            Catch ex As Exception

            End Try

            For i As Integer = 0 To DGV_Voucher.Columns.Count - 1
                ' Sheet cells are indexed from 1, so grid column i lands in sheet column i + 1.
                ' For example, the grid's amount columns 4 and 5 become sheet columns E and F.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = DGV_Voucher.Columns(i).HeaderText.ToString
            Next

            Dim DateCol As New ArrayList()
            Try
                For Each item As DataGridViewColumn In DGV_Voucher.Columns
                    If item.Tag = "N" Or item.Tag = "c" Or item.Tag = "D" Then
                        DateCol.Add(item.Index)
                    End If
                Next
            Catch ex As Exception

            End Try

            Dim mysheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misvalue As Object = Reflection.Missing.Value
            With mysheet
                .Range("A1", misvalue).EntireRow.Font.Bold = True
            End With

            DGV_Voucher.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText

            ' Copy mode excludes headers, so the copied text is only the data rows, tab separated,
            ' and can be pasted below the header row just written.
            DGV_Voucher.SelectAll()

            Dim dataObj As DataObject = DGV_Voucher.GetClipboardContent()

            Dim RowItemArray() As String = Nothing

            Dim s = TryCast(dataObj.GetData(DataFormats.UnicodeText), String)

            ' Replaces whatever the user had on the clipboard. Clear below then empties it.
            Clipboard.SetText(s, TextDataFormat.UnicodeText)

            With mysheet
                ' The target runs from A2 to the last grid column, on row RowCount + 1. For
                ' example, 120 grid rows fill sheet rows 2 to 121.
                .Range("A2:" & GlobalVariable1.ConvertToLetter(DGV_Voucher.ColumnCount) & DGV_Voucher.RowCount + 1, misvalue).Select()
            End With

            mysheet.Paste()

            Clipboard.Clear()

            ' mysheet is handed to releaseObject1 and not used afterwards. Later steps reach the
            ' sheet through ActiveSheet again.
            releaseObject1(mysheet)


            '##########################################################################################################################################Adhoc

            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            ' Autofit runs before the width cap below, so the cap acts on fitted widths.
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            ' These used-range alignments are partly overridden later: column A ends up right
            ' aligned, and the header row is centered.
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft


            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            ' Row 2 is selected before freezing, so row 1 stays in view while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            '#############################################################################################################################################Adhoc

            For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                ' Any column wider than 80 after autofit is cut back to 80 and set to wrap its
                ' text, so long ledger names or narrations spill onto extra lines.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select()
            Next

            Try

                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                ' The entire column of A2 is column A, the formatted date. Right alignment set
                ' here replaces the left alignment set earlier.
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                '--------------Amount column Align
                Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select()
                ' Sheet column 4 holds the voucher number. Sheet columns 5 and 6 hold the grid's
                ' two amount columns.
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 1).select()
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select()
                ' The Comma style applies only to E and F, the two amount columns. The cleaned
                ' digit-and-dot text pasted into them is read by Excel as numbers.
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            GlobalVariable1.EndProgressBar()

            Try
                ' Removes the fallback file GetNewXMLFile may have written. If the reply parsed
                ' directly, the file is normally absent and nothing happens.
                If System.IO.File.Exists(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then

                    System.IO.File.Delete(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try

            Try

                Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
                ' Sets column A to right alignment again, after the autofit and width steps.
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
            Catch ex As Exception

            End Try

            Try
                GlobalVariable1.HormoniseColName()
                GlobalVariable1.HormoniseWorksheetName()
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            GlobalVariable1.EndProgressBar()

            ' Run after the column-wide alignments above, so the header cells, including A1, end
            ' up centered and bold.
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Select()

        Catch ex As Exception
            GlobalVariable1.EndProgressBar()
            ' Any other error in the run is reported, and ScreenUpdating and DisplayAlerts are
            ' switched back on.
            MessageBox.Show("Error: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try

        Try
            Globals.ThisAddIn.Application.Range("A1").Select()
            ' Runs after both normal completion and the outer error handler, but not after any of
            ' the Exit Sub paths. With no arguments, AutoFilter turns filtering on or off for the
            ' region around A1 on the active sheet.
            Globals.ThisAddIn.Application.Selection.AutoFilter()
        Catch ex As Exception

        End Try
    End Sub

#End Region

End Class
