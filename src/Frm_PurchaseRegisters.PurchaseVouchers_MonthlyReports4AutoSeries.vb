' Turns one month's purchase vouchers into a new worksheet in the open Excel workbook: it sets the
' form-level RequestXML for the Month_StartDate to Month_EndDate range and calls
' Response_TallyRequest, which takes no arguments. The XML reply is cleaned and parsed, then
' flattened into DGV_DisplayMonthWise with one grid row per ledger or allocation entry, each row
' repeating its voucher's header fields. When the Parent or PrimaryGroup check boxes are set, an
' ODBC query fills those two columns by ledger name. The grid is then copied through the clipboard
' into a sheet named from MonthName and the Details/Summary choice, formatted, and trimmed of
' unchecked columns. xlApp must already have an active workbook and sheet, because the new sheet
' is inserted after the active one.
Imports System.IO
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Text.RegularExpressions
Imports System.Data.Odbc
Imports System.Xml
Imports System.Drawing.Printing
Imports WINCER_PF
Imports WINCER_GRD
Imports System.Web.Script.Serialization
Imports Newtonsoft.Json
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.Xml.Serialization
Imports System.Data.OleDb
Imports System.Reflection
Imports System.Drawing
Imports Microsoft.Office.Core
Imports System.Windows
Imports System.Windows.Forms
Imports System.Windows.Forms.DataVisualization.Charting
Imports Microsoft.VisualStudio.Tools.Applications.Runtime
Imports Microsoft.Win32
Imports VB = Microsoft.VisualBasic
Imports Outlook = Microsoft.Office.Interop.Outlook
Imports Word = Microsoft.Office.Interop.Word
Imports System.Data.SqlClient
Imports System.Management

Partial Public Class Frm_PurchaseRegisters
    Inherits System.Windows.Forms.Form

    Private Sub PurchaseVouchers_MonthlyReports4AutoSeries()
        ' Alerts and screen redraws stay off while the sheet is built; the error exits at the
        ' Tally call and at XML parsing turn ScreenUpdating back on before leaving.
        xlApp.DisplayAlerts = False
        xlApp.ScreenUpdating = False
        ' The grid is filled by hand with Rows.Add, so any bound source is detached first;
        ' otherwise Rows.Clear and Rows.Add would fail on a bound grid.
        DGV_DisplayMonthWise.DataSource = Nothing
        DGV_DisplayMonthWise.Rows.Clear()
        Try
            StartProgressBar()
            Dim responseFromServer As String = Nothing
            RequestXML = Nothing
            Try
                ' Asks for the Purchase Vouchers report as XML between the two dates, which are
                ' embedded as quoted strings in SVFROMDATE and SVTODATE; RequestXML is form state
                ' set here so that the argument-less Response_TallyRequest call below can use it.
                RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Purchase Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=""Date"">""" & Month_StartDate & """</SVFROMDATE><SVTODATE TYPE=""Date"">""" & Month_EndDate & """</SVTODATE></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Purchase Vouchers"" ISMODIFY=""Yes""></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                responseFromServer = Nothing
                responseFromServer = Response_TallyRequest()
                Try
                    ' Every question mark is removed from the reply before parsing; if the reply
                    ' is Nothing the Replace throws, the catch swallows it, and the Nothing check
                    ' further down ends the run.
                    responseFromServer = responseFromServer.Replace("?", "")
                Catch ex As Exception
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                ' A failure in the request itself aborts the whole report with a message; nothing
                ' has been written to the grid or workbook yet.
                EndProgressBar()
                xlApp.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try

            ' In VB, comparing a String to Nothing with = also matches the empty string, so both a
            ' null and an empty reply end the run silently, after the progress bar is closed.
            If responseFromServer = Nothing Then
                EndProgressBar()
                Exit Sub
            End If
            Try
                Dim Str As String = responseFromServer
                ' Removes encoded CR, LF and CRLF character references and &quot; entities from
                ' the raw text, so that field values reach the grid without embedded line breaks
                ' or quote marks.
                Dim regx As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim Str1 As String = regx.Replace(Str, "")
                responseFromServer = Str1
            Catch ex As Exception
            End Try
            Try
                ' Chr(5) is a control character that XML 1.0 does not allow, so XmlDocument would
                ' reject the reply if it were left in; it is turned into a space instead.
                responseFromServer = responseFromServer.Replace(Chr(5), " ")
            Catch ex As Exception
            End Try
            Try
                Dim doc As XmlDocument = New XmlDocument
                Try
                    ' The cleaned string is parsed directly first; only if that throws does the
                    ' code fall back to GetNewXMLFile and read test_Db.XML from the T_CAAT folder.
                    ' That file is deleted near the end of a successful run, and if the fallback
                    ' load also fails the outer catch shows the message and aborts.
                    doc.Load(New StringReader(responseFromServer))
                Catch ex As Exception
                    GetNewXMLFile(responseFromServer)
                    doc.Load(pfFolderPath & "\WINCER\T_CAAT\" & "test_Db.XML")
                End Try

                ' Each VOUCHER element under the envelope becomes at least one grid row; if there
                ' are no matches, the grid stays empty and the "No Records Found" branch below
                ' handles it.
                Dim nodes As XmlNodeList = doc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/TALLYMESSAGE/VOUCHER")
                Dim node2014 As XmlNode
                For Each node2014 In nodes
                    Dim Voucher_Date, Voucher_Type, Voucher_Number, PartyLedger_Name, Narration As String
                    Voucher_Date = Nothing
                    Voucher_Type = Nothing
                    Voucher_Number = Nothing
                    PartyLedger_Name = Nothing
                    Narration = Nothing
                    Dim GST_reg_type, GST_reg_num, PartyState_Name, PlaceOfSupply As String
                    GST_reg_type = Nothing
                    GST_reg_num = Nothing
                    PartyState_Name = Nothing
                    PlaceOfSupply = Nothing
                    ' Each header field is read in its own Try, so a voucher missing any of these
                    ' child elements keeps Nothing for that field only and still produces its row.
                    Try
                        Voucher_Date = node2014.SelectSingleNode("DATE").InnerText
                    Catch ex As Exception
                    End Try
                    Try
                        Voucher_Type = node2014.SelectSingleNode("VOUCHERTYPENAME").InnerText
                    Catch ex As Exception
                    End Try
                    Try
                        Voucher_Number = node2014.SelectSingleNode("VOUCHERNUMBER").InnerText
                    Catch ex As Exception
                    End Try
                    Try
                        PartyLedger_Name = node2014.SelectSingleNode("PARTYLEDGERNAME").InnerText
                    Catch ex As Exception
                    End Try
                    Try
                        Narration = node2014.SelectSingleNode("NARRATION").InnerText
                    Catch ex As Exception
                    End Try
                    Try
                        GST_reg_num = node2014.SelectSingleNode("PARTYGSTIN").InnerText
                    Catch ex As Exception
                    End Try
                    Try
                        GST_reg_type = node2014.SelectSingleNode("GSTREGISTRATIONTYPE").InnerText
                    Catch ex As Exception
                    End Try
                    Try
                        PartyState_Name = node2014.SelectSingleNode("STATENAME").InnerText
                    Catch ex As Exception
                    End Try
                    Try
                        PlaceOfSupply = node2014.SelectSingleNode("PLACEOFSUPPLY").InnerText
                    Catch ex As Exception
                    End Try
                    Dim Final_Date As String = Nothing
                    Try
                        ' Voucher_Date arrives as YYYYMMDD. CDate parses a DD/MM/YYYY rebuild
                        ' under the current culture, but Final_Date is overwritten either way with
                        ' day, getMonthName of the month digits, and year; e.g. "20230415" becomes
                        ' "15 " & getMonthName("04") & " 2023".
                        If Not Voucher_Date Is Nothing AndAlso Not Voucher_Date = "" Then
                            Final_Date = CDate(Voucher_Date.Substring(6, 2) & "/" & Voucher_Date.Substring(4, 2) & "/" & Voucher_Date.Substring(0, 4))
                            Final_Date = Voucher_Date.Substring(6, 2) & " " & getMonthName(Voucher_Date.Substring(4, 2)) & " " & Voucher_Date.Substring(0, 4)
                        End If
                    Catch ex As Exception
                        ' The catch path builds the same text. If the date is shorter than eight
                        ' characters, Substring throws here outside any inner Try, which sends
                        ' control to the outer catch and aborts the whole report.
                        Final_Date = Voucher_Date.Substring(6, 2) & " " & getMonthName(Voucher_Date.Substring(4, 2)) & " " & Voucher_Date.Substring(0, 4)
                    End Try

                    ' This first row carries the voucher header; the first entry found in any of
                    ' the three entry lists below fills its ledger and amount cells instead of
                    ' adding a new row.
                    DGV_DisplayMonthWise.Rows.Add()
                    DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(0).Value = Final_Date
                    DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(2).Value = Voucher_Type
                    DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(3).Value = Voucher_Number
                    DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(6).Value = PartyLedger_Name
                    DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(7).Value = Narration
                    DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(10).Value = GST_reg_num
                    DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(11).Value = GST_reg_type
                    DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(12).Value = PartyState_Name
                    DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(13).Value = PlaceOfSupply
                    ' Startrow counts entries across all three lists for this voucher:
                    ' LEDGERENTRIES, then ALLLEDGERENTRIES, then the accounting allocations. Only
                    ' the very first entry overall reuses the header row, and a voucher with no
                    ' entries keeps one row with blank ledger and amount cells.
                    Dim nodeNew As XmlNodeList = node2014.SelectNodes("LEDGERENTRIES.LIST")
                    Dim Startrow As Integer = 0
                    For Each node1 As XmlNode In nodeNew
                        If Startrow = 0 Then
                            Dim LedgerName1, LedgerAmount As String
                            LedgerName1 = ""
                            LedgerAmount = ""
                            ' Name and amount share one Try: if LEDGERNAME is missing, both stay
                            ' empty; if only AMOUNT is missing, the name is kept and the empty
                            ' amount falls into the non-negative branch, leaving cell 5 blank.
                            Try
                                LedgerName1 = node1.SelectSingleNode("LEDGERNAME").InnerText
                                LedgerAmount = node1.SelectSingleNode("AMOUNT").InnerText
                            Catch ex As Exception
                            End Try
                            DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(1).Value = LedgerName1
                            ' Amounts containing a minus sign go to cell 4 (sheet column E) and
                            ' all others to cell 5 (sheet column F). For the "=" form, the text
                            ' after the equals sign is kept: "x = -₹ 8000.00" splits to " -₹
                            ' 8000.00", which becomes " 8000.00" once "-₹ " is removed; the stray
                            ' space is stripped later by the digit filter.
                            If LedgerAmount.Contains("-") Then
                                If LedgerAmount.Contains("=") Then
                                    Dim arr() As String = LedgerAmount.Split("=")
                                    Dim FinalLedAmount = arr(1)
                                    FinalLedAmount = FinalLedAmount.Replace("-₹ ", "")
                                    DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = FinalLedAmount
                                Else
                                    ' A plain negative such as "-1500.00" loses every minus sign
                                    ' and is stored as "1500.00" in cell 4.
                                    LedgerAmount = LedgerAmount.Replace("-", "")
                                    DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = LedgerAmount
                                End If
                            Else
                                If LedgerAmount.Contains("=") Then
                                    Dim arr() As String = LedgerAmount.Split("=")
                                    Dim FinalLedAmount = arr(1)
                                    FinalLedAmount = FinalLedAmount.Replace(" ₹ ", "")
                                    DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = FinalLedAmount
                                Else
                                    DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = LedgerAmount
                                End If
                            End If
                        Else    ''''''''''''' Add new row for another LedgerAmount.........
                            ' Every entry after the first adds a fresh row that repeats the
                            ' voucher's date, type, number, party, narration and GST fields, so
                            ' each row can be filtered on its own in the sheet.
                            DGV_DisplayMonthWise.Rows.Add()
                            DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(0).Value = Final_Date
                            DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(2).Value = Voucher_Type
                            DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(3).Value = Voucher_Number
                            DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(6).Value = PartyLedger_Name
                            DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(7).Value = Narration
                            DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(10).Value = GST_reg_num
                            DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(11).Value = GST_reg_type
                            DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(12).Value = PartyState_Name
                            DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(13).Value = PlaceOfSupply
                            Dim LedgerName1, LedgerAmount As String
                            LedgerName1 = ""
                            LedgerAmount = ""
                            Try
                                LedgerName1 = node1.SelectSingleNode("LEDGERNAME").InnerText
                                LedgerAmount = node1.SelectSingleNode("AMOUNT").InnerText
                            Catch ex As Exception
                            End Try
                            DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(1).Value = LedgerName1
                            If LedgerAmount.Contains("-") Then
                                If LedgerAmount.Contains("=") Then
                                    Dim arr() As String = LedgerAmount.Split("=")
                                    Dim FinalLedAmount = arr(1)
                                    FinalLedAmount = FinalLedAmount.Replace("-₹ ", "")
                                    DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = FinalLedAmount
                                Else
                                    LedgerAmount = LedgerAmount.Replace("-", "")
                                    DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = LedgerAmount
                                End If
                            Else
                                If LedgerAmount.Contains("=") Then
                                    Dim arr() As String = LedgerAmount.Split("=")
                                    Dim FinalLedAmount = arr(1)
                                    FinalLedAmount = FinalLedAmount.Replace(" ₹ ", "")
                                    DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = FinalLedAmount
                                Else
                                    DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = LedgerAmount
                                End If
                            End If
                        End If
                        ' The counter is not reset between the three lists, so entries from the
                        ' later lists always add new rows once any earlier entry has been written.
                        Startrow = Startrow + 1


                    Next
                    ' The Try around the whole list means an exception ends only this list for the
                    ' current voucher; the allocation list and the following vouchers are still
                    ' processed.
                    Try
                        Dim nodeNew2 As XmlNodeList = node2014.SelectNodes("ALLLEDGERENTRIES.LIST")
                        For Each node2 As XmlNode In nodeNew2
                            If Startrow = 0 Then
                                Dim LedgerName2, LedgerAmount2 As String
                                LedgerName2 = ""
                                LedgerAmount2 = ""
                                Try
                                    LedgerName2 = node2.SelectSingleNode("LEDGERNAME").InnerText
                                    LedgerAmount2 = node2.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(1).Value = LedgerName2
                                If LedgerAmount2.Contains("-") Then
                                    If LedgerAmount2.Contains("=") Then
                                        Dim arr() As String = LedgerAmount2.Split("=")
                                        Dim FinalLedAmount2 = arr(1)
                                        FinalLedAmount2 = FinalLedAmount2.Replace("-₹ ", "")
                                        DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = FinalLedAmount2
                                    Else
                                        LedgerAmount2 = LedgerAmount2.Replace("-", "")
                                        DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = LedgerAmount2
                                    End If
                                Else
                                    If LedgerAmount2.Contains("=") Then
                                        Dim arr() As String = LedgerAmount2.Split("=")
                                        Dim FinalLedAmount2 = arr(1)
                                        FinalLedAmount2 = FinalLedAmount2.Replace(" ₹ ", "")
                                        DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = FinalLedAmount2
                                    Else
                                        DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = LedgerAmount2
                                    End If
                                End If
                            Else    ''''''''''''' Add new row for another LedgerAmount.........
                                DGV_DisplayMonthWise.Rows.Add()
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(0).Value = Final_Date
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(2).Value = Voucher_Type
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(3).Value = Voucher_Number
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(6).Value = PartyLedger_Name
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(7).Value = Narration
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(10).Value = GST_reg_num
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(11).Value = GST_reg_type
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(12).Value = PartyState_Name
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(13).Value = PlaceOfSupply
                                Dim LedgerName2, LedgerAmount2 As String
                                LedgerName2 = ""
                                LedgerAmount2 = ""
                                Try
                                    LedgerName2 = node2.SelectSingleNode("LEDGERNAME").InnerText
                                    LedgerAmount2 = node2.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(1).Value = LedgerName2
                                If LedgerAmount2.Contains("-") Then
                                    If LedgerAmount2.Contains("=") Then
                                        Dim arr() As String = LedgerAmount2.Split("=")
                                        Dim FinalLedAmount2 = arr(1)
                                        FinalLedAmount2 = FinalLedAmount2.Replace("-₹ ", "")
                                        DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = FinalLedAmount2
                                    Else
                                        LedgerAmount2 = LedgerAmount2.Replace("-", "")
                                        DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = LedgerAmount2
                                    End If
                                Else
                                    If LedgerAmount2.Contains("=") Then
                                        Dim arr() As String = LedgerAmount2.Split("=")
                                        Dim FinalLedAmount2 = arr(1)
                                        FinalLedAmount2 = FinalLedAmount2.Replace(" ₹ ", "")
                                        DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = FinalLedAmount2
                                    Else
                                        DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = LedgerAmount2
                                    End If

                                End If
                            End If
                            Startrow = Startrow + 1
                        Next
                    Catch ex As Exception
                    End Try
                    Try
                        ' These are allocations nested inside inventory entries, read with the
                        ' same first-row and new-row rules as the ledger lists above.
                        Dim node2014_1 As XmlNodeList = node2014.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                        For Each node2_1 As XmlNode In node2014_1
                            If Startrow = 0 Then
                                Dim LedgerName2, LedgerAmount2 As String
                                LedgerName2 = ""
                                LedgerAmount2 = ""
                                Try
                                    LedgerName2 = node2_1.SelectSingleNode("LEDGERNAME").InnerText
                                    LedgerAmount2 = node2_1.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(1).Value = LedgerName2
                                If LedgerAmount2.Contains("-") Then
                                    If LedgerAmount2.Contains("=") Then
                                        Dim arr() As String = LedgerAmount2.Split("=")
                                        Dim FinalLedAmount2 = arr(1)
                                        FinalLedAmount2 = FinalLedAmount2.Replace("-₹ ", "")
                                        DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = FinalLedAmount2
                                    Else
                                        LedgerAmount2 = LedgerAmount2.Replace("-", "")
                                        DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = LedgerAmount2
                                    End If
                                Else
                                    If LedgerAmount2.Contains("=") Then
                                        Dim arr() As String = LedgerAmount2.Split("=")
                                        Dim FinalLedAmount2 = arr(1)
                                        FinalLedAmount2 = FinalLedAmount2.Replace(" ₹ ", "")
                                        DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = FinalLedAmount2
                                    Else
                                        DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = LedgerAmount2
                                    End If
                                End If
                            Else    ''''''''''''' Add new row for another LedgerAmount.........
                                DGV_DisplayMonthWise.Rows.Add()
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(0).Value = Final_Date
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(2).Value = Voucher_Type
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(3).Value = Voucher_Number
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(6).Value = PartyLedger_Name
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(7).Value = Narration
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(10).Value = GST_reg_num
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(11).Value = GST_reg_type
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(12).Value = PartyState_Name
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(13).Value = PlaceOfSupply
                                Dim LedgerName2, LedgerAmount2 As String
                                LedgerName2 = ""
                                LedgerAmount2 = ""
                                Try
                                    LedgerName2 = node2_1.SelectSingleNode("LEDGERNAME").InnerText
                                    LedgerAmount2 = node2_1.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(1).Value = LedgerName2
                                If LedgerAmount2.Contains("-") Then
                                    If LedgerAmount2.Contains("=") Then
                                        Dim arr() As String = LedgerAmount2.Split("=")
                                        Dim FinalLedAmount2 = arr(1)
                                        FinalLedAmount2 = FinalLedAmount2.Replace("-₹ ", "")
                                        DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = FinalLedAmount2
                                    Else
                                        LedgerAmount2 = LedgerAmount2.Replace("-", "")
                                        DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = LedgerAmount2
                                    End If
                                Else
                                    If LedgerAmount2.Contains("=") Then
                                        Dim arr() As String = LedgerAmount2.Split("=")
                                        Dim FinalLedAmount2 = arr(1)
                                        FinalLedAmount2 = FinalLedAmount2.Replace(" ₹ ", "")
                                        DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = FinalLedAmount2
                                    Else
                                        DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = LedgerAmount2
                                    End If

                                End If
                            End If
                            Startrow = Startrow + 1
                        Next
                    Catch ex As Exception
                    End Try
                Next

            Catch ex As Exception
                ' A parse failure, such as both loads failing, shows the error, restores screen
                ' updating and leaves without creating a sheet; rows already added to the grid
                ' remain.
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                xlApp.ScreenUpdating = True
                Exit Sub
            End Try
            ' The ledger lookup runs only when at least one of the two hierarchy columns was
            ' requested; cells 8 and 9 stay empty otherwise.
            If (Chk_MW_Trans_Parent.Checked = True Or Chk_MW_Trans_PriGrp.Checked = True) Then
                Try
                    'START_ODBC_CONNECTION_RUN_QUERY
                    Dim con As New OdbcConnection
                    Dim dt As New DataTable
                    Try
                        ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one; ODBC drivers
                        ' must match the process bitness, so the DSN is chosen to suit.
                        If IntPtr.Size = 4 Then
                            con = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                        ElseIf IntPtr.Size = 8 Then
                            con = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                        End If
                    Catch ex As Exception
                    End Try
                    Dim SelectQuery As String = ""
                    ' Returns one row per ledger with name, parent and primary group, which are
                    ' read back by position as row(0), row(1) and row(2).
                    SelectQuery = "Select $Name,$Parent,$_PrimaryGroup from ListofAllLedgers"
                    ' Any failure from here on, such as a missing DSN or an unreachable server,
                    ' lands in the catch below. Parent and PrimaryGroup are then left blank and
                    ' the error message is shown.
                    Try
                        con.Open()
                        Dim da As New OdbcDataAdapter(SelectQuery, con)
                        da.Fill(dt)
                    Finally
                        ' The connection is closed whether or not the fill succeeds; the exception
                        ' still propagates to the catch below.
                        con.Close()
                    End Try
                    ' Each ledger row is compared with every grid row, so the cost is ledgers ×
                    ' grid rows. The match ignores case, every grid row with that ledger name gets
                    ' the values, and if the list repeats a name, the later row's values are the
                    ' ones kept.
                    For Each row As DataRow In dt.Rows
                        For i As Integer = 0 To DGV_DisplayMonthWise.RowCount - 1
                            If LCase(row(0)) = LCase(DGV_DisplayMonthWise.Rows(i).Cells(1).Value) Then
                                DGV_DisplayMonthWise.Rows(i).Cells(8).Value = row(1)
                                DGV_DisplayMonthWise.Rows(i).Cells(9).Value = row(2)
                            End If
                        Next
                    Next
                Catch ex As Exception
                    EndProgressBar()
                    MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End Try
            End If
            Try
                ' Amount cells are reduced to digits and dots; e.g. " 1,23,456.00" becomes
                ' "123456.00". Each Replace removes all copies of a character, and the For Each
                ' still walks the original string, so later repeats are harmless.
                For i As Integer = 0 To DGV_DisplayMonthWise.Rows.Count - 1
                    If DGV_DisplayMonthWise.Rows(i).Cells(4).Value Is Nothing = False Then
                        ' Cell 4 has its minus signs removed before the filter; the filter would
                        ' drop them anyway, since "-" is not in the kept set.
                        DGV_DisplayMonthWise.Rows(i).Cells(4).Value = DGV_DisplayMonthWise.Rows(i).Cells(4).Value.ToString.Replace("-", "")
                        Dim txt As String = DGV_DisplayMonthWise.Rows(i).Cells(4).Value
                        If txt <> Nothing Then
                            Dim inputString As String = txt
                            For Each c As Char In inputString
                                Select Case c
                                    Case "0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c, "."c

                                    Case Else
                                        inputString = inputString.Replace(c, String.Empty)
                                End Select
                            Next
                            DGV_DisplayMonthWise.Rows(i).Cells(4).Value = inputString
                        End If
                    End If
                    ' Cell 5 goes through the same filter. An empty string equals Nothing in VB,
                    ' so empty cells are left unchanged.
                    If DGV_DisplayMonthWise.Rows(i).Cells(5).Value Is Nothing = False Then
                        Dim txt As String = DGV_DisplayMonthWise.Rows(i).Cells(5).Value
                        If txt <> Nothing Then
                            Dim inputString As String = txt
                            For Each c As Char In inputString
                                Select Case c
                                    Case "0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c, "."c

                                    Case Else
                                        inputString = inputString.Replace(c, String.Empty)
                                End Select
                            Next
                            DGV_DisplayMonthWise.Rows(i).Cells(5).Value = inputString
                        End If
                    End If
                Next
            Catch ex As Exception
            End Try
            DGV_DisplayMonthWise.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_DisplayMonthWise.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            ' Maps the form-level MonthName to the sheet name base in GFName, choosing the Det or
            ' Sum form from the radio buttons. If MonthName matches none of these or neither radio
            ' is checked, GFName keeps whatever value it already had.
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
            ' With no rows, an empty placeholder sheet is still created and named, and its name
            ' recorded, so that the month still appears in the workbook and in
            ' Ary_SelectedMonthNames.
            If DGV_DisplayMonthWise.RowCount = 0 Then
                ' Passing only the After argument inserts the new sheet right after the active one
                ' and makes it the active sheet, which every later xlApp.ActiveSheet call relies
                ' on.
                xlApp.ActiveWorkbook.Worksheets.Add(, xlApp.ActiveWorkbook.Sheets(xlApp.ActiveSheet.name))
                Dim SheetName As String = GFName
                Try
                    ' The final name comes from ListOfSheetNames. If it or the rename throws, the
                    ' sheet keeps Excel's default name and is not added to Ary_SelectedMonthNames.
                    Dim NewSheetName = ListOfSheetNames(SheetName)
                    xlApp.ActiveSheet.Name = NewSheetName
                    'Build the List of selected Months.....
                    Ary_SelectedMonthNames.Add(NewSheetName)
                Catch ex As Exception
                End Try
                Try
                    ' Clears the entire sheet grid before writing the single message cell.
                    xlApp.ActiveSheet.Range("A1:XFD1048576").Select()
                    xlApp.Selection.ClearContents
                    xlApp.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    xlApp.ActiveSheet.Columns().Autofit()
                    xlApp.ActiveSheet.Range("A1").Select()
                Catch ex As Exception
                End Try
                EndProgressBar()
                Exit Sub
            End If
            xlApp.ActiveWorkbook.Worksheets.Add(, xlApp.ActiveWorkbook.Sheets(xlApp.ActiveSheet.name))
            Dim SheetName1 As String = GFName
            Try
                Dim NewSheetName1 = ListOfSheetNames(SheetName1)
                xlApp.ActiveSheet.Name = NewSheetName1
                'Build the List of selected Months.....
                Ary_SelectedMonthNames.Add(NewSheetName1)
            Catch ex As Exception
            End Try
            Try
                Delimiters()
            Catch ex As Exception
            End Try
            'Export Headers
            For j As Integer = 0 To DGV_DisplayMonthWise.Columns.Count - 1
                ' Grid column j becomes sheet column j + 1, so grid cells 4 and 5 land in sheet
                ' columns E and F, which the Comma style and the blank-row check below depend on.
                xlApp.ActiveSheet.cells(1, j + 1) = DGV_DisplayMonthWise.Columns(j).HeaderText.ToString()
            Next
            Dim xlWorkSheet As Object = xlApp.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            With xlWorkSheet
                ' Make header's text Bold
                .Range("A1", misValue).EntireRow.Font.Bold = True
                ' Actual data copied to clipboard starts from the 2nd row
                DGV_DisplayMonthWise.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                ' Copy the DataGridView to the clipboard
                DGV_DisplayMonthWise.SelectAll()
                ' GetClipboardContent returns the selected cells as tab-separated rows; the
                ' Unicode text form keeps characters such as ₹ intact. This replaces whatever the
                ' user had on the clipboard, and the clipboard is cleared after the paste.
                Dim dataText As String = TryCast(DGV_DisplayMonthWise.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(dataText, TextDataFormat.UnicodeText)
                ' The target is A2 down to the last column letter and RowCount + 1, because row 1
                ' is the header; e.g. 14 columns and 50 rows, with ConvertToLetter giving N,
                ' yields "A2:N51".
                .Range("A2:" & ConvertToLetter(DGV_DisplayMonthWise.ColumnCount) & (DGV_DisplayMonthWise.RowCount + 1), misValue).Select()
                .Paste()
                Clipboard.Clear()
            End With

            ' Later formatting goes through xlApp.ActiveSheet rather than this local reference.
            releaseObject1(xlWorkSheet)
            xlApp.ActiveSheet.Tab.ColorIndex = 33
            xlApp.ActiveSheet.columns.autofit()
            xlApp.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
            xlApp.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
            xlApp.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
            ' Selecting row 2 before setting FreezePanes freezes the rows above it, keeping the
            ' header row in view while scrolling.
            xlApp.ActiveSheet.Rows(2).Select
            xlApp.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            xlApp.ActiveSheet.cells(1, 1).select
            xlApp.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
            xlApp.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            xlApp.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            xlApp.ActiveSheet.columns.autofit()
            ' Auto-fitted columns wider than 80 characters are capped at 80 and set to wrap, so
            ' that long fields such as narrations do not stretch the sheet.
            For i = 0 To xlApp.ActiveSheet.UsedRange.columns.count - 1
                xlApp.ActiveSheet.cells(1, i + 1).entirecolumn.select
                If xlApp.Selection.ColumnWidth > 80 Then
                    xlApp.Selection.ColumnWidth = 80
                    xlApp.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                End If
                xlApp.ActiveSheet.cells(1, i + 1).select
            Next
            '''Changes for Summary.....
            Try
                ' Columns E and F hold the two amount columns from grid cells 4 and 5; the Comma
                ' number style is applied to both entire columns.
                xlApp.ActiveSheet.Columns("E:E").EntireColumn.Select()
                xlApp.Selection.Style = "Comma"
            Catch ex As Exception
            End Try
            Try
                xlApp.ActiveSheet.Columns("F:F").EntireColumn.Select()
                xlApp.Selection.Style = "Comma"
            Catch ex As Exception
            End Try
            xlApp.ActiveSheet.cells(1, 1).select
            Try
                ' Right-aligns columns A, D, E and F. Cells(1, 4) through Cells(1, 6) are D, E and
                ' F, so this follows the column order before any column deletions.
                xlApp.ActiveSheet.Range("A2").Select()
                xlApp.Selection.entirecolumn.select
                xlApp.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                xlApp.Cells(1, 4).entirecolumn.select
                xlApp.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                xlApp.Cells(1, 5).entirecolumn.select
                xlApp.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                xlApp.Cells(1, 6).entirecolumn.select
                xlApp.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                xlApp.Cells(1, 1).select
            Catch ex As Exception
            End Try
            FreezeHeaderRow()
            ' The Details view keeps every row. The Summary view deletes rows whose column E is
            ' blank, that is, rows without an amount in grid cell 4. SpecialCells throws when
            ' there are no blanks, and that is swallowed.
            If Rb_MW_Details.Checked = True Then
            ElseIf Rb_MW_Summary.Checked = True Then
                '''Remove Blank Rows
                Try
                    xlApp.ActiveSheet.Columns("E").SpecialCells(Microsoft.Office.Interop.Excel.XlCellType.xlCellTypeBlanks).EntireRow.Delete
                Catch ex As Exception
                End Try
            End If
            Try
                '''Check & Remove Columns for Ledgers....
                xlApp.ActiveSheet.Cells.Select()
                xlApp.ScreenUpdating = False
                Dim Yr As Int32
                Yr = 25

                ' Columns are scanned from 25 down to 1 because deleting a column shifts the ones
                ' to its right leftward; going right to left means no unchecked column is skipped.
                ' Only the first 25 columns are examined, matching on the header texts in row 1.
                Do While (Yr >= 1)
                    If Chk_MW_Trans_PriGrp.Checked = False Then
                        If xlApp.ActiveSheet.Cells(1, Yr).Value = "PrimaryGroup" Then
                            xlApp.ActiveSheet.Columns(Yr).Select()
                            xlApp.Selection.Delete()
                        End If
                    End If
                    If Chk_MW_Trans_Parent.Checked = False Then
                        If xlApp.ActiveSheet.Cells(1, Yr).Value = "Parent" Then
                            xlApp.ActiveSheet.Columns(Yr).Select()
                            xlApp.Selection.Delete()
                        End If
                    End If
                    If Chk_MW_Narration.Checked = False Then
                        If xlApp.ActiveSheet.Cells(1, Yr).Value = "Narration" Then
                            xlApp.ActiveSheet.Columns(Yr).Select()
                            xlApp.Selection.Delete()
                        End If
                    End If
                    If Chk_MW_PartyLedgerName.Checked = False Then
                        If xlApp.ActiveSheet.Cells(1, Yr).Value = "PartyName" Then
                            xlApp.ActiveSheet.Columns(Yr).Select()
                            xlApp.Selection.Delete()
                        End If
                    End If
                    If Chk_MW_PartyGSTIN.Checked = False Then
                        If xlApp.ActiveSheet.Cells(1, Yr).Value = "PartyGSTIN" Then
                            xlApp.ActiveSheet.Columns(Yr).Select()
                            xlApp.Selection.Delete()
                        End If
                    End If
                    If Chk_MW_GSTRegType.Checked = False Then
                        If xlApp.ActiveSheet.Cells(1, Yr).Value = "GST_Registration_Type" Then
                            xlApp.ActiveSheet.Columns(Yr).Select()
                            xlApp.Selection.Delete()
                        End If
                    End If
                    If Chk_MW_StateName.Checked = False Then
                        If xlApp.ActiveSheet.Cells(1, Yr).Value = "State" Then
                            xlApp.ActiveSheet.Columns(Yr).Select()
                            xlApp.Selection.Delete()
                        End If
                    End If
                    If Chk_MW_PlaceofSupply.Checked = False Then
                        If xlApp.ActiveSheet.Cells(1, Yr).Value = "Place_of_Supply" Then
                            xlApp.ActiveSheet.Columns(Yr).Select()
                            xlApp.Selection.Delete()
                        End If
                    End If
                    Yr = Yr - 1
                Loop
            Catch ex As Exception
            End Try
            xlApp.Cells(1, 1).select

            EndProgressBar()
            Try
                ' Removes the file the XML fallback loads, so that a later run cannot read a stale
                ' file when its own fallback is used.
                If (File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & "test_Db.XML")) Then
                    File.Delete(pfFolderPath & "\WINCER\T_CAAT\" & "test_Db.XML")
                End If
            Catch ex As Exception
            End Try
            Try
                ' With A1 selected, AutoFilter with no arguments toggles filter buttons over the
                ' contiguous header and data block.
                xlApp.Range("A1").Select()
                xlApp.Selection.AutoFilter()
            Catch ex As Exception
            End Try
            Try
                ' Runs after the column deletions, which match header texts as they were exported,
                ' before these calls may alter names.
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception
            End Try
            Try
                ' If row 2's first five cells are all empty, for example after the Summary view
                ' deleted every row, the sheet is cleared and replaced by the single "No Records
                ' Found" message.
                If xlApp.ActiveSheet.Cells(2, 1).Value = Nothing And xlApp.ActiveSheet.Cells(2, 2).Value = Nothing And xlApp.ActiveSheet.Cells(2, 3).Value = Nothing And xlApp.ActiveSheet.Cells(2, 4).Value = Nothing And xlApp.ActiveSheet.Cells(2, 5).Value = Nothing Then
                    xlApp.ActiveSheet.Range("A1:XFD1048576").Select()
                    xlApp.Selection.ClearContents
                    xlApp.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    xlApp.ActiveSheet.Columns().Autofit()
                End If
            Catch ex As Exception
            End Try
            xlApp.ActiveSheet.cells(1, 1).select
        Catch ex As Exception
            ' Any other failure shows its message here; the sheet may already be partly built, and
            ' ScreenUpdating is not turned back on on this path.
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            EndProgressBar()
        End Try
    End Sub

End Class
