' Fetches, for each ledger in Ary_RcptPymtsCashBankLedgers, that ledger's vouchers over a
' fiscal-year range by sending an XML export request through GlobalVariable1. It flattens each
' voucher into rows of DGV_CashDetails: date, ledger or pay-head name, voucher type, voucher
' number, and the amount placed in either a negative-amount column or a positive-amount column.
' Payroll vouchers are handled apart: pay heads are summed across employees, and a Salary Payable
' row is added to balance the voucher when it has none. After every ledger is read, the grid goes
' through the clipboard onto a new worksheet inserted after the active one in the Excel host. That
' sheet is then formatted, filtered so rows with a blank negative-amount cell are deleted, and
' reduced to a single Amount column.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports System.Drawing.Text
Imports System.IO
Imports System.Management
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Xml
Imports i = Microsoft.Office.Interop.Excel
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Security.AccessControl
Imports System.IO.Compression
Imports System.Net.Http
Imports Newtonsoft.Json
Imports T_CAAT.GlobalVariable1
Imports Mixpanel
Imports Microsoft.Win32
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html
Imports iTextSharp.text.html.simpleparser
Imports System.ComponentModel
Imports WINCER_PF
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Vbe.Interop
Imports System.Reflection

Partial Public Class Frm_Audit_CashBankTrans
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes no parameters and returns nothing. It reads state from outside its body (the ledger
    ''' list, the two radio buttons, gReMinVal, gReMaxVal, GFName, pfFolderPath) and writes Ledger,
    ''' RequestXML, SheetFileName and Org_SheetName as it goes. Its whole output is the grid
    ''' contents and the worksheet built from them.
    ''' </summary>
    Private Sub PaymentsCashBankTransactions()
        ' Both settings stay off while the many Select and format calls below run. They are set
        ' back to True in the outer Catch near the end.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' Becomes True right after the output sheet is inserted. The outer Catch reads it to
        ' decide whether to stop, or to fall through to the filter step on the sheet that already
        ' exists.
        Dim SheetAdded As Boolean = False
        Try
            GlobalVariable1.StartProgressBar1()

            Dim Response As String = Nothing
            RequestXML = Nothing
            ' The grid is unbound first because a data-bound DataGridView throws on Rows.Clear.
            ' The grid is cleared once per run, not once per ledger, so rows from all ledgers
            ' accumulate and end up on one sheet.
            DGV_CashDetails.DataSource = Nothing
            DGV_CashDetails.Rows.Clear()
            ' Each ledger goes through the same steps in order: build the request, fetch, clean
            ' the text, parse, and add rows. A failure while building or fetching any one ledger's
            ' request ends the whole run.
            For Each LedgerItem As Object In Ary_RcptPymtsCashBankLedgers
                Ledger = LedgerItem.ToString
                ' Only names that contain "&" also lose their apostrophes and double quotes. For
                ' example, "A&B's" becomes "A&amp;Bs", while "O'Neil" keeps its apostrophe.
                If Ledger.Contains("&") Then
                    Try
                        Ledger = Ledger.Replace("&", "&amp;")
                        Ledger = Ledger.Replace("'", "")
                        Ledger = Ledger.Replace("""", "")
                    Catch ex As Exception
                    End Try
                Else
                    Ledger = Ledger
                End If
                ' This runs for every ledger, so a "<" in the name cannot open a tag inside
                ' CHILDOF. For example, "A<B" becomes "A&lt;B".
                Ledger = Ledger.Replace("<", "&lt;")
                Try
                    ' The two branches send the same request and differ only in where the date
                    ' variables sit among the static variables. If neither button is checked, no
                    ' branch assigns RequestXML, so it keeps the Nothing set before the loop.
                    If Rb_TallyGateway.Checked Then
                        ' Asks for a collection of type VOUCHERS:LEDGER limited by CHILDOF to the
                        ' current ledger, fetching ALLLEDGERENTRIES.LIST, PARTYNAME and Narration.
                        ' The range runs from 1 April of gReMinVal to 31 March of gReMaxVal. With
                        ' 2022 and 2023 the dates are "01/04/2022" and "31/03/2023", each wrapped
                        ' in double quotes inside its element.
                        RequestXML = "<ENVELOPE>" &
                   "<HEADER>" &
                       "<VERSION>1</VERSION>" &
                       "<TALLYREQUEST>Export</TALLYREQUEST>" &
                       "<TYPE>Collection</TYPE>" &
                       "<ID>Vouchers of Party</ID>" &
                   "</HEADER>" &
                  "<BODY>" &
                    "<DESC>" &
                        "<STATICVARIABLES>" &
                            "<EXPLODEFLAG>Yes</EXPLODEFLAG>" &
                            "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" &
                            "<SVFROMDATE TYPE=""Date"">""01/04/" & gReMinVal & """</SVFROMDATE>" &
                            "<SVTODATE TYPE=""Date"">""31/03/" & gReMaxVal & """</SVTODATE>" &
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

                    ElseIf Rb_Custom.Checked Then
                        ' Same collection, ledger filter and date range as the gateway branch
                        ' above.
                        RequestXML = "<ENVELOPE>" &
                   "<HEADER>" &
                       "<VERSION>1</VERSION>" &
                       "<TALLYREQUEST>Export</TALLYREQUEST>" &
                       "<TYPE>Collection</TYPE>" &
                       "<ID>Vouchers of Party</ID>" &
                   "</HEADER>" &
                  "<BODY>" &
                    "<DESC>" &
                        "<STATICVARIABLES>" &
                            "<SVFROMDATE TYPE=""Date"">""01/04/" & gReMinVal & """</SVFROMDATE>" &
                            "<SVTODATE TYPE=""Date"">""31/03/" & gReMaxVal & """</SVTODATE>" &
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
                    End If
                    ' RequestXML has just been assigned, and Response_TallyRequest is then called
                    ' with no arguments. If this call throws, the Catch below ends the run.
                    Response = Nothing
                    Response = GlobalVariable1.Response_TallyRequest()
                    Try
                        ' Every "?" in the reply is removed, including any inside narrations or
                        ' names. When the reply is Nothing, Replace throws and the error is
                        ' swallowed, so Response stays Nothing and the ledger is skipped further
                        ' down.
                        Response = Response.Replace("?", "")
                    Catch ex As Exception
                    End Try
                    Try
                        GlobalVariable1.HttpReplace()
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    ' Rows already gathered for earlier ledgers are abandoned here: the method
                    ' returns before any sheet is written.
                    GlobalVariable1.EndProgressBar()
                    MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
                    Exit Sub
                End Try
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception
                End Try
                ' The progress bar is started again for each ledger once its reply is in hand.
                ' Each skipped ledger ends it again just below.
                GlobalVariable1.STartProgressBar()
                ' By the same VB rule, an empty response equals Nothing here. Either case skips
                ' this ledger; later ledgers are still fetched and the rows written to a sheet.
                If Response = Nothing Then
                    GlobalVariable1.EndProgressBar()
                    Continue For
                End If
                Try
                    Dim inputString As String = Response
                    ' Removes encoded line breaks and &quot; entities so a multi-line narration
                    ' becomes one line. Quote characters in the text are removed along with them.
                    Dim myRegex As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    Dim resultString As String = myRegex.Replace(inputString, "")
                    Response = resultString
                Catch ex As Exception
                End Try
                Try
                    ' U+0005 is a control character that XML 1.0 does not allow, so loading the
                    ' string would fail. Turning it into a space lets it parse.
                    Response = Response.Replace(ChrW(5), " ")
                Catch ex As Exception
                End Try
                Try
                    Dim doc As New XmlDocument()
                    Try

                        ' The first attempt parses the cleaned reply straight from memory.
                        doc.Load(New StringReader(Response))
                    Catch ex As Exception

                        ' If in-memory parsing throws, GetNewXMLFile is given the reply and the
                        ' document is then loaded from test_Db.XML under pfFolderPath. That file
                        ' is deleted after the sheet is written. If this load fails too, the Catch
                        ' of the enclosing Try swallows the error and the ledger adds no rows.
                        GetNewXMLFile(Response)
                        doc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                    End Try
                    ' The path is absolute, so only VOUCHER elements directly under the collection
                    ' are read. A reply with none of them adds nothing for this ledger.
                    Dim listListNodes As XmlNodeList = doc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")
                    For Each LedgerNode As XmlNode In listListNodes
                        ' These are declared inside the loop, so a voucher with a missing node
                        ' gets blanks rather than the previous voucher's values.
                        Dim Vch_Date1 As String = ""
                        Dim Vch_Particular As String = ""
                        Dim Vch_No As String = ""
                        Dim Vch_Date As String = Nothing
                        Try
                            ' A missing DATE node throws before the type is read, so both the date
                            ' and the type stay "". Such a voucher then takes the non-payroll
                            ' branch.
                            Vch_Date1 = LedgerNode.SelectSingleNode("DATE").InnerText
                            Vch_Particular = LedgerNode.SelectSingleNode("VOUCHERTYPENAME").InnerText
                            Try

                                ' Journal vouchers never read VOUCHERNUMBER, so their rows have a
                                ' blank voucher-number cell.
                                If Vch_Particular <> "Journal" Then
                                    Vch_No = LedgerNode.SelectSingleNode("VOUCHERNUMBER").InnerText
                                End If
                            Catch ex As Exception
                            End Try
                        Catch ex As Exception
                        End Try
                        Try
                            ' DATE is read as yyyymmdd. For example, "20230415" gives "15/04/2023"
                            ' for CDate, and then the display text "15 " & getMonthName("04") & "
                            ' 2023". The CDate result is overwritten at once, so the display text
                            ' is the same whether or not CDate succeeds.
                            If Vch_Date1 IsNot Nothing AndAlso Vch_Date1 <> "" Then
                                Vch_Date = CDate(Vch_Date1.Substring(6, 2) & "/" & Vch_Date1.Substring(4, 2) & "/" & Vch_Date1.Substring(0, 4))
                                Vch_Date = Vch_Date1.Substring(6, 2) & " " & getMonthName(Vch_Date1.Substring(4, 2)) & " " & Vch_Date1.Substring(0, 4)
                            End If
                        Catch ex As Exception
                            ' When DATE is shorter than eight characters, Substring throws again
                            ' here. That error escapes to the Catch of the Try around the voucher
                            ' loop, so this voucher and every later voucher of the same ledger are
                            ' dropped.
                            Vch_Date = Vch_Date1.Substring(6, 2) & " " & getMonthName(Vch_Date1.Substring(4, 2)) & " " & Vch_Date1.Substring(0, 4)
                        End Try
                        ' The test is case-insensitive, so "Payroll" and "PAYROLL" both take this
                        ' branch.
                        If LCase(Vch_Particular) = LCase("payroll") Then
                            ' r is the grid index of this voucher's first row. It marks the lower
                            ' bound for the pay-head merge search, the Salary Payable search and
                            ' the balancing sums, so those never touch rows of earlier vouchers.
                            Dim r As Integer = DGV_CashDetails.RowCount
                            Try

                                Try

                                    DGV_CashDetails.Refresh()
                                    ' Setting ColumnCount before every Rows.Add makes sure the six
                                    ' cells the code writes to exist. It works because the grid
                                    ' was unbound at the start.
                                    DGV_CashDetails.ColumnCount = 6
                                Catch ex As Exception
                                End Try


                                ' Every payroll voucher gets this first row even when it has no
                                ' employee entries. In that case the row keeps only the date, type
                                ' and number.
                                DGV_CashDetails.Rows.Add()

                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(0).Value = Vch_Date
                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(2).Value = Vch_Particular
                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(3).Value = Vch_No

                                ' check counts the employee entries handled so far. The first
                                ' employee lays out one row per pay head, and later employees are
                                ' merged into those rows by name.
                                Dim ListNodes As XmlNodeList = LedgerNode.SelectNodes("CATEGORYENTRY.LIST/EMPLOYEEENTRIES.LIST")
                                Dim check As Integer = 0
                                For Each Ledger1 As XmlNode In ListNodes

                                    If check = 0 Then
                                        Dim Participant_nodes As XmlNodeList = Ledger1.SelectNodes("PAYHEADALLOCATIONS.LIST")
                                        Dim Participantcheck As Integer = 0
                                        Dim Ledger1Name As String = ""
                                        Dim Ledger1Amt As String = ""
                                        For Each Participant_node As XmlNode In Participant_nodes
                                            ' The first pay head of the first employee fills the
                                            ' row already added for the voucher. Each further pay
                                            ' head of that employee gets a new row, with no
                                            ' merging even if a name repeats.
                                            If Participantcheck = 0 Then
                                                Try
                                                    Ledger1Name = Participant_node.SelectSingleNode("PAYHEADNAME").InnerText
                                                    Ledger1Amt = Participant_node.SelectSingleNode("AMOUNT").InnerText
                                                Catch ex As Exception
                                                End Try
                                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(1).Value = Ledger1Name
                                                ' The side depends on whether a "-" appears anywhere
                                                ' in the text: with one, the amount goes to column
                                                ' 4, and without one, to column 5. A plain
                                                ' "-1500.00" is stored as "1500.00" in column 4, and
                                                ' "1500.00" is stored unchanged in column 5.
                                                If Ledger1Amt.Contains("-") = True Then
                                                    If Ledger1Amt.Contains("=") = True Then
                                                        Dim ArrAmt() As String = Ledger1Amt.Split("=")

                                                        ' When the text contains "=", only the part after
                                                        ' the first "=" is kept. For example, "A=-₹ 500"
                                                        ' splits into "A" and "-₹ 500", and removing "-₹ "
                                                        ' leaves "500".
                                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = ArrAmt(1).Replace("-₹ ", "")
                                                    Else
                                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = Ledger1Amt.Replace("-", "")
                                                    End If
                                                Else
                                                    If Ledger1Amt.Contains("=") = True Then
                                                        Dim ArrAmt() As String = Ledger1Amt.Split("=")

                                                        ' The positive form must have a space on both sides
                                                        ' of the rupee sign to be stripped. For example, "A=
                                                        ' ₹ 500" gives " ₹ 500" and then "500".
                                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = ArrAmt(1).Replace(" ₹ ", "")
                                                    Else
                                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = Ledger1Amt
                                                    End If
                                                End If

                                            Else
                                                ' A further pay head of the first employee gets its
                                                ' own row, carrying the voucher's date, type and
                                                ' number, and is filled exactly as the first one
                                                ' was.
                                                Try

                                                    DGV_CashDetails.Refresh()
                                                    DGV_CashDetails.ColumnCount = 6
                                                Catch ex As Exception
                                                End Try


                                                DGV_CashDetails.Rows.Add()

                                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(0).Value = Vch_Date
                                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(2).Value = Vch_Particular
                                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(3).Value = Vch_No
                                                Try
                                                    Ledger1Name = Participant_node.SelectSingleNode("PAYHEADNAME").InnerText
                                                    Ledger1Amt = Participant_node.SelectSingleNode("AMOUNT").InnerText
                                                Catch ex As Exception
                                                End Try
                                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(1).Value = Ledger1Name
                                                If Ledger1Amt.Contains("-") = True Then
                                                    If Ledger1Amt.Contains("=") = True Then
                                                        Dim ArrAmt() As String = Ledger1Amt.Split("=")

                                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = ArrAmt(1).Replace("-₹ ", "")
                                                    Else
                                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = Ledger1Amt.Replace("-", "")
                                                    End If
                                                Else
                                                    If Ledger1Amt.Contains("=") = True Then
                                                        Dim ArrAmt() As String = Ledger1Amt.Split("=")

                                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = ArrAmt(1).Replace(" ₹ ", "")
                                                    Else
                                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = Ledger1Amt
                                                    End If
                                                End If
                                            End If
                                            Participantcheck += 1
                                        Next
                                    Else
                                        ' For the second and later employees, each pay head is
                                        ' first matched by name against this voucher's rows and is
                                        ' added to that row's total if found.
                                        Dim Participant_nodes As XmlNodeList = Ledger1.SelectNodes("PAYHEADALLOCATIONS.LIST")
                                        Dim Participantcheck As Integer = 0
                                        Dim Ledger1Name As String = ""
                                        Dim Ledger1Amt As String = ""
                                        For Each Participant_node As XmlNode In Participant_nodes
                                            Try

                                                Ledger1Name = Participant_node.SelectSingleNode("PAYHEADNAME").InnerText
                                                Ledger1Amt = Participant_node.SelectSingleNode("AMOUNT").InnerText
                                            Catch ex As Exception
                                            End Try
                                            Dim val As Boolean = False
                                            Dim sel_row As Integer = 0
                                            ' The search starts at r and stops at the first row
                                            ' whose name cell equals the pay head. If the first
                                            ' employee listed the same pay head twice, only the
                                            ' first of those rows receives later amounts.
                                            For i As Integer = r To DGV_CashDetails.RowCount - 1
                                                If DGV_CashDetails.Rows(i).Cells(1).Value = Ledger1Name Then
                                                    val = True
                                                    sel_row = i
                                                    Exit For
                                                Else
                                                    val = False
                                                End If
                                            Next
                                            ' A match adds to that row's running total as Decimal.
                                            ' An empty cell converts to 0. For example, Basic at
                                            ' -1000 for the first employee and -1200 for the
                                            ' second leaves 2200 in column 4 of the Basic row.
                                            If val = True Then
                                                If Ledger1Amt.Contains("-") = True Then
                                                    If Ledger1Amt.Contains("=") = True Then
                                                        Dim ArrAmt() As String = Ledger1Amt.Split("=")

                                                        ' Running totals are converted with CType to
                                                        ' Decimal. If a conversion fails, control jumps to
                                                        ' the Catch of the voucher-level Try, so the
                                                        ' remaining pay heads and the Salary Payable line of
                                                        ' this voucher are not written.
                                                        DGV_CashDetails.Rows(sel_row).Cells(4).Value = CType(DGV_CashDetails.Rows(sel_row).Cells(4).Value, Decimal) + CType(ArrAmt(1).Replace("-₹ ", ""), Decimal)
                                                    Else
                                                        ' An amount text without "=" is summed after all of
                                                        ' its "-" signs are removed.
                                                        DGV_CashDetails.Rows(sel_row).Cells(4).Value = CType(DGV_CashDetails.Rows(sel_row).Cells(4).Value, Decimal) + CType(Ledger1Amt.Replace("-", ""), Decimal)
                                                    End If
                                                Else
                                                    If Ledger1Amt.Contains("=") = True Then
                                                        Dim ArrAmt() As String = Ledger1Amt.Split("=")

                                                        DGV_CashDetails.Rows(sel_row).Cells(5).Value = CType(DGV_CashDetails.Rows(sel_row).Cells(5).Value, Decimal) + CType(ArrAmt(1).Replace(" ₹ ", ""), Decimal)
                                                    Else
                                                        ' A positive amount with no "=" is converted as it
                                                        ' stands. Its text must therefore convert to Decimal
                                                        ' under the rule described at the debit sum.
                                                        DGV_CashDetails.Rows(sel_row).Cells(5).Value = CType(DGV_CashDetails.Rows(sel_row).Cells(5).Value, Decimal) + CType(Ledger1Amt, Decimal)
                                                    End If
                                                End If
                                            Else
                                                ' A pay head that the first employee did not have
                                                ' gets a new row, filled the same way as the first
                                                ' employee's rows.
                                                Try

                                                    DGV_CashDetails.Refresh()
                                                    DGV_CashDetails.ColumnCount = 6
                                                Catch ex As Exception
                                                End Try


                                                DGV_CashDetails.Rows.Add()

                                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(0).Value = Vch_Date
                                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(2).Value = Vch_Particular
                                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(3).Value = Vch_No
                                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(1).Value = Ledger1Name

                                                If Ledger1Amt.Contains("-") = True Then
                                                    If Ledger1Amt.Contains("=") = True Then
                                                        Dim ArrAmt() As String = Ledger1Amt.Split("=")

                                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = ArrAmt(1).Replace("-₹ ", "")
                                                    Else
                                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = Ledger1Amt.Replace("-", "")
                                                    End If
                                                Else
                                                    If Ledger1Amt.Contains("=") = True Then
                                                        Dim ArrAmt() As String = Ledger1Amt.Split("=")

                                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = ArrAmt(1).Replace(" ₹ ", "")
                                                    Else
                                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = Ledger1Amt
                                                    End If
                                                End If
                                            End If
                                        Next

                                    End If
                                    ' Counting every employee here is what sends all employees
                                    ' after the first into the merge path.
                                    check += 1
                                Next
                                ' The search runs over this voucher's rows only and ignores case.
                                ' It decides whether a balancing row is still needed.
                                Dim val_2 As Boolean = False
                                For i As Integer = r To DGV_CashDetails.RowCount - 1
                                    If LCase(DGV_CashDetails.Rows(i).Cells(1).Value) = LCase("Salary Payable") Then
                                        val_2 = True
                                        Exit For
                                    End If
                                Next
                                ' When the voucher has no Salary Payable row, one is added whose
                                ' amount is the difference between its two sides.
                                If val_2 = False Then
                                    Try
                                        DGV_CashDetails.Refresh()
                                        DGV_CashDetails.ColumnCount = 6
                                    Catch ex As Exception
                                    End Try
                                    DGV_CashDetails.Rows.Add()
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(0).Value = Vch_Date
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(2).Value = Vch_Particular
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(3).Value = Vch_No
                                    Dim Dr_Amt As Decimal = 0
                                    Dim Cr_Amt As Decimal = 0
                                    ' The range includes the row just added. Its amount cells are
                                    ' still empty, so CDec counts them as 0.
                                    For i As Integer = r To DGV_CashDetails.RowCount - 1
                                        Dr_Amt += CDec(DGV_CashDetails.Rows(i).Cells(4).Value)
                                        Cr_Amt += CDec(DGV_CashDetails.Rows(i).Cells(5).Value)
                                    Next

                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(1).Value = "Salary Payable"
                                    ' The difference goes on the side that balances the voucher.
                                    ' For example, 2200 in column 4 and 500 in column 5 puts 1700
                                    ' in column 5, and 0 against 800 puts 800 in column 4.
                                    If Dr_Amt - Cr_Amt < 0 Then
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = Cr_Amt - Dr_Amt
                                    Else
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = Dr_Amt - Cr_Amt
                                    End If
                                    ' A voucher that already balances needs no Salary Payable
                                    ' line, so the row just added is removed again.
                                    If Dr_Amt - Cr_Amt = 0 Then
                                        DGV_CashDetails.Rows.RemoveAt(DGV_CashDetails.RowCount - 1)
                                    End If
                                End If
                            Catch ex As Exception
                            End Try
                        Else
                            ' Every non-payroll voucher gets one row before its entries are read.
                            ' A voucher with no entries in any of the three lists keeps a row with
                            ' only the date, type and number.
                            Try

                                DGV_CashDetails.Refresh()
                                DGV_CashDetails.ColumnCount = 6
                            Catch ex As Exception
                            End Try


                            DGV_CashDetails.Rows.Add()

                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(0).Value = Vch_Date
                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(2).Value = Vch_Particular
                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(3).Value = Vch_No
                            ' check is shared across the three entry lists read for this voucher.
                            ' Only the very first entry found in any list fills the row above, and
                            ' every later entry gets a row of its own.
                            Dim ListNodes As XmlNodeList = LedgerNode.SelectNodes("LEDGERENTRIES.LIST")
                            Dim check As Integer = 0
                            For Each Ledger1 As XmlNode In ListNodes

                                ' Unlike payroll, entries here are not merged by name. Two entries
                                ' for the same ledger produce two rows.
                                If check = 0 Then
                                    Dim Ledger1Name As String = ""
                                    Dim Ledger1Amt As String = ""
                                    Try

                                        Ledger1Name = Ledger1.SelectSingleNode("LEDGERNAME").InnerText
                                        Ledger1Amt = Ledger1.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(1).Value = Ledger1Name
                                    If Ledger1Amt.Contains("-") = True Then
                                        If Ledger1Amt.Contains("=") = True Then
                                            Dim ArrAmt() As String = Ledger1Amt.Split("=")

                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = ArrAmt(1).Replace("-₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = Ledger1Amt.Replace("-", "")
                                        End If
                                    Else
                                        If Ledger1Amt.Contains("=") = True Then
                                            Dim ArrAmt() As String = Ledger1Amt.Split("=")

                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = ArrAmt(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = Ledger1Amt
                                        End If
                                    End If
                                Else
                                    ' Later entries each add a row and repeat the voucher's date,
                                    ' type and number, so every row can be read on its own.
                                    Try

                                        DGV_CashDetails.Refresh()
                                        DGV_CashDetails.ColumnCount = 6
                                    Catch ex As Exception
                                    End Try


                                    DGV_CashDetails.Rows.Add()

                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(0).Value = Vch_Date
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(2).Value = Vch_Particular
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(3).Value = Vch_No
                                    Dim Ledger1Name As String = ""
                                    Dim Ledger1Amt As String = ""
                                    Try

                                        Ledger1Name = Ledger1.SelectSingleNode("LEDGERNAME").InnerText
                                        Ledger1Amt = Ledger1.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(1).Value = Ledger1Name

                                    If Ledger1Amt.Contains("-") = True Then
                                        If Ledger1Amt.Contains("=") = True Then
                                            Dim ArrAmt() As String = Ledger1Amt.Split("=")

                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = ArrAmt(1).Replace("-₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = Ledger1Amt.Replace("-", "")
                                        End If
                                    Else
                                        If Ledger1Amt.Contains("=") = True Then
                                            Dim ArrAmt() As String = Ledger1Amt.Split("=")

                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = ArrAmt(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = Ledger1Amt
                                        End If
                                    End If

                                End If
                                check += 1
                            Next




                            ' These entries are read after the plain ledger entries and continue
                            ' the same count. A failure partway through this list skips the rest
                            ' of it, but the inventory list below is still read.
                            Try
                                Dim listalls As XmlNodeList = LedgerNode.SelectNodes("ALLLEDGERENTRIES.LIST")
                                For Each Ledger1 As XmlNode In listalls

                                    If check = 0 Then
                                        Dim Ledger1Name As String = ""
                                        Dim Ledger1Amt As String = ""
                                        Try

                                            Ledger1Name = Ledger1.SelectSingleNode("LEDGERNAME").InnerText
                                            Ledger1Amt = Ledger1.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception
                                        End Try
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(1).Value = Ledger1Name
                                        If Ledger1Amt.Contains("-") = True Then
                                            If Ledger1Amt.Contains("=") = True Then
                                                Dim ArrAmt() As String = Ledger1Amt.Split("=")

                                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = ArrAmt(1).Replace("-₹ ", "")
                                            Else
                                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = Ledger1Amt.Replace("-", "")
                                            End If
                                        Else
                                            If Ledger1Amt.Contains("=") = True Then
                                                Dim ArrAmt() As String = Ledger1Amt.Split("=")

                                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = ArrAmt(1).Replace(" ₹ ", "")
                                            Else
                                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = Ledger1Amt
                                            End If
                                        End If
                                    Else
                                        Try

                                            DGV_CashDetails.Refresh()
                                            DGV_CashDetails.ColumnCount = 6
                                        Catch ex As Exception
                                        End Try


                                        DGV_CashDetails.Rows.Add()

                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(0).Value = Vch_Date
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(2).Value = Vch_Particular
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(3).Value = Vch_No
                                        Dim Ledger1Name As String = ""
                                        Dim Ledger1Amt As String = ""
                                        Try

                                            Ledger1Name = Ledger1.SelectSingleNode("LEDGERNAME").InnerText
                                            Ledger1Amt = Ledger1.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception
                                        End Try
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(1).Value = Ledger1Name

                                        If Ledger1Amt.Contains("-") = True Then
                                            If Ledger1Amt.Contains("=") = True Then
                                                Dim ArrAmt() As String = Ledger1Amt.Split("=")

                                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = ArrAmt(1).Replace("-₹ ", "")
                                            Else
                                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = Ledger1Amt.Replace("-", "")
                                            End If
                                        Else
                                            If Ledger1Amt.Contains("=") = True Then
                                                Dim ArrAmt() As String = Ledger1Amt.Split("=")

                                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = ArrAmt(1).Replace(" ₹ ", "")
                                            Else
                                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = Ledger1Amt
                                            End If
                                        End If
                                    End If
                                    check += 1
                                Next
                            Catch ex As Exception
                            End Try

                            Try
                                ' The path reaches into inventory entries for their accounting
                                ' allocations. Each allocation is written like a ledger entry, and
                                ' its own Try keeps an error here from affecting the rows already
                                ' added.
                                Dim listinvs As XmlNodeList = LedgerNode.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                                For Each Ledger1 As XmlNode In listinvs

                                    If check = 0 Then
                                        Dim Ledger1Name As String = ""
                                        Dim Ledger1Amt As String = ""
                                        Try

                                            Ledger1Name = Ledger1.SelectSingleNode("LEDGERNAME").InnerText
                                            Ledger1Amt = Ledger1.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception
                                        End Try
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(1).Value = Ledger1Name
                                        If Ledger1Amt.Contains("-") = True Then
                                            If Ledger1Amt.Contains("=") = True Then
                                                Dim ArrAmt() As String = Ledger1Amt.Split("=")

                                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = ArrAmt(1).Replace("-₹ ", "")
                                            Else
                                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = Ledger1Amt.Replace("-", "")
                                            End If
                                        Else
                                            If Ledger1Amt.Contains("=") = True Then
                                                Dim ArrAmt() As String = Ledger1Amt.Split("=")

                                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = ArrAmt(1).Replace(" ₹ ", "")
                                            Else
                                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = Ledger1Amt
                                            End If
                                        End If
                                    Else
                                        Try

                                            DGV_CashDetails.Refresh()
                                            DGV_CashDetails.ColumnCount = 6
                                        Catch ex As Exception
                                        End Try


                                        DGV_CashDetails.Rows.Add()

                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(0).Value = Vch_Date
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(2).Value = Vch_Particular
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(3).Value = Vch_No
                                        Dim Ledger1Name As String = ""
                                        Dim Ledger1Amt As String = ""
                                        Try

                                            Ledger1Name = Ledger1.SelectSingleNode("LEDGERNAME").InnerText
                                            Ledger1Amt = Ledger1.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception
                                        End Try
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(1).Value = Ledger1Name

                                        If Ledger1Amt.Contains("-") = True Then
                                            If Ledger1Amt.Contains("=") = True Then
                                                Dim ArrAmt() As String = Ledger1Amt.Split("=")

                                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = ArrAmt(1).Replace("-₹ ", "")
                                            Else
                                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = Ledger1Amt.Replace("-", "")
                                            End If
                                        Else
                                            If Ledger1Amt.Contains("=") = True Then
                                                Dim ArrAmt() As String = Ledger1Amt.Split("=")

                                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = ArrAmt(1).Replace(" ₹ ", "")
                                            Else
                                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = Ledger1Amt
                                            End If
                                        End If
                                    End If
                                    check += 1
                                Next
                            Catch ex As Exception
                            End Try
                        End If
                    Next
                Catch ex As Exception
                End Try

                Try

                    ' This pass runs over the whole grid after each ledger, so rows from earlier
                    ' ledgers are cleaned again. That has no further effect once they hold only
                    ' digits and dots.
                    For i As Integer = 0 To DGV_CashDetails.Rows.Count - 1


                        ' Summed cells hold Decimal values, so ToString turns them back into text
                        ' before the "-" signs are removed.
                        If DGV_CashDetails.Rows(i).Cells(4).Value IsNot Nothing Then
                            DGV_CashDetails.Rows(i).Cells(4).Value = DGV_CashDetails.Rows(i).Cells(4).Value.ToString.Replace("-", "")
                            Dim txt1 As String = (DGV_CashDetails.Rows(i).Cells(4).Value)
                            ' An empty string equals Nothing here, so an empty cell skips the loop
                            ' and is written back as "".
                            If txt1 <> Nothing Then
                                ' The loop walks the original text, because reassigning txt1 does
                                ' not change what For Each enumerates. Each other character is
                                ' removed everywhere it occurs. For example, " ₹ 1,250.50" becomes
                                ' "1250.50".
                                For Each c As [Char] In txt1
                                    Select Case c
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
                                            txt1 = txt1.Replace(c, String.Empty)
                                    End Select
                                Next
                            End If

                            DGV_CashDetails.Rows(i).Cells(4).Value = txt1
                        End If
                        ' The positive-amount column gets the same filtering, so any "-" left in
                        ' it is removed as well.
                        If DGV_CashDetails.Rows(i).Cells(5).Value IsNot Nothing Then
                            Dim txt2 As String = (DGV_CashDetails.Rows(i).Cells(5).Value)
                            If txt2 <> Nothing Then
                                For Each c As [Char] In txt2
                                    Select Case c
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
                                            txt2 = txt2.Replace(c, String.Empty)
                                    End Select
                                Next
                            End If
                            DGV_CashDetails.Rows(i).Cells(5).Value = txt2
                        End If
                    Next
                Catch ex As Exception
                End Try
                ' Both amount columns of the grid are right-aligned. Setting this once per ledger
                ' has the same result as setting it once.
                DGV_CashDetails.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                DGV_CashDetails.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            Next
            ' When no ledger produced any row, a sheet saying "No Records Found" is added in place
            ' of the data sheet.
            If DGV_CashDetails.RowCount = 0 Then
                GlobalVariable1.EndProgressBar()
                Try

                    ' Passing the active sheet as the second argument (After) inserts the new
                    ' sheet to its right, and Excel makes the new sheet active. Every ActiveSheet
                    ' call that follows works on it.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                    Dim EmptySheetName As String = GFName
                    Try
                        ' If naming fails, the sheet keeps the name Excel gave it, and the message
                        ' is still written.
                        SheetFileName = ListOfSheetNames(EmptySheetName)
                        Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
                    Catch ex As Exception
                    End Try
                    ' The whole sheet is selected and cleared, so the Bold below applies to every
                    ' cell, not only A1.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception
                End Try
                ' This path ends without the filter step. The progress bar has already been ended
                ' above.
                Exit Sub
            End If
            Dim newly = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            SheetAdded = True
            Dim BaseSheetName As String = GFName
            Try
                ' The name is "Vch_" plus the name ListOfSheetNames returns for GFName. The final
                ' name Excel reports is kept in both SheetFileName and Org_SheetName.
                SheetFileName = ListOfSheetNames(BaseSheetName)
                Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
                SheetFileName = Globals.ThisAddIn.Application.ActiveSheet.Name
                Org_SheetName = SheetFileName
            Catch ex As Exception
                ' The fallback adds the current second (0 to 59) to the name. For example, "Cash"
                ' at 37 seconds gives "Vch_Cash37". SheetFileName still holds its earlier value
                ' here if ListOfSheetNames was what threw.
                Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName & Now.Second
                SheetFileName = Globals.ThisAddIn.Application.ActiveSheet.Name
                Org_SheetName = SheetFileName
            End Try
            Try
                GlobalVariable1.Delimiters()
            Catch ex As Exception
            End Try

            ' Row 1 gets the grid's column headers, so the data pasted below starts on row 2.
            For i As Integer = 0 To DGV_CashDetails.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = DGV_CashDetails.Columns(i).HeaderText.ToString
            Next
            Dim ssa As Object = Globals.ThisAddIn.Application.ActiveSheet
            With ssa
                .Range("A1", Type.Missing).EntireRow.Font.Bold = True
            End With
            Dim dataObj As DataObject
            ' The grid's rows are copied as tab-separated Unicode text without headers, placed on
            ' the system clipboard and pasted into the sheet. This replaces whatever the user had
            ' on the clipboard.
            DGV_CashDetails.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            DGV_CashDetails.SelectAll()
            dataObj = DGV_CashDetails.GetClipboardContent
            Dim filedata As String = TryCast(dataObj.GetData(DataFormats.UnicodeText), String)
            Clipboard.SetText(filedata, TextDataFormat.UnicodeText)
            With ssa
                ' The target runs from A2 to the last grid column in row RowCount + 1, one row
                ' lower because of the header. With 10 grid rows and 6 columns the last row is 11.
                .Range("A2:" & ConvertToLetter(DGV_CashDetails.ColumnCount) & DGV_CashDetails.RowCount + 1, Type.Missing).Select()
                .Paste()
            End With
            ' The clipboard is emptied after pasting, so the copied rows do not stay on it.
            Clipboard.Clear()
            ssa = Nothing
            ' newly is not used after this point. Every later step reaches the sheet through
            ' ActiveSheet.
            releaseObject1(newly)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = i.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = i.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = i.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            ' Selecting row 2 before setting FreezePanes freezes the panes above it, keeping the
            ' header row in view.
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = i.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = i.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            ' Any column wider than 80 is capped at 80 and set to wrap. For example, a narration
            ' column autofitted to 120 ends up 80 wide with its text wrapped.
            For i As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select
            Next
            Try

                ' Columns A, D, E and F are right-aligned. This comes after the left alignment
                ' given to column A above, so column A ends right-aligned.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = i.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = i.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = i.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = i.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 1).select
            Catch ex As Exception
            End Try
            GlobalVariable1.FreezeHeaderRow()
            Try
                ' The workbook's built-in "Comma" style is applied to both amount columns, E and
                ' F.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select()

                Globals.ThisAddIn.Application.Selection.Style = "Comma"

            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            Try
                ' The fallback XML file is removed once the sheet is built. The next parse that
                ' fails in memory reads whatever GetNewXMLFile leaves at that path.
                If File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & "test_Db.XML") Then
                    File.Delete(pfFolderPath & "\WINCER\T_CAAT\" & "test_Db.XML")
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
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            If Not SheetAdded Then
                GlobalVariable1.EndProgressBar()
                Exit Sub
            End If
        End Try
        ' This runs even after the export above has failed once the new sheet was added, so it
        ' acts on whichever sheet is then active.
        Try
            GlobalVariable1.Add_Filter()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        Catch ex As Exception
        End Try
        ' The count includes the header row. For example, 12 used rows give the selection "2:12"
        ' and the filter range "$A$1:$F$12".
        Dim UsedRowCount As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & UsedRowCount & "").Select
            ' Field 5 is column E, which holds the grid's column 4, where negative amounts (the
            ' debit side) were written. The criteria "=" shows only rows whose E cell is blank.
            ' Deleting the rows selected just before, while the filter is on, removes only those
            ' visible rows. So credit-only lines, a Salary Payable credit among them, are dropped; then
            ' column F is deleted and E is renamed "Amount".
            Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$F$" & UsedRowCount & "").AutoFilter(Field:=5, Criteria1:="=")
            ' Deleting with Shift up closes the gaps left by the removed rows.
            Globals.ThisAddIn.Application.Selection.Delete(Shift:=XlDirection.xlUp)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' This clears the filter so every remaining row shows again. It throws when no filter
            ' is active, which the Catch absorbs.
            Globals.ThisAddIn.Application.ActiveSheet.ShowAllData()
            ' After column F is deleted, column E is the only amount column left.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("F:F").Delete()
            Globals.ThisAddIn.Application.ActiveSheet.Range("E1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Amount"
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
        Catch ex As Exception

        End Try

        ' The progress bar is ended on every path that reaches the end of the method, including
        ' the one where the export failed after the sheet was added.
        GlobalVariable1.EndProgressBar()
    End Sub
End Class
