' Builds a monthly purchase register worksheet in Excel from an accounting server. For each ledger
' checked in Chk_SelectLedger1, it sends an XML export request for that ledger's vouchers between
' Month_StartDate and Month_EndDate, repairs accented letters in the reply, and parses every
' voucher into DGV_DisplayExt, one grid row per ledger entry. When asked, it adds each row's
' parent and primary group, read over ODBC. It then reduces the amounts to digits and points and
' copies the grid through the clipboard into a new sheet after the active one, named from GFName.
' The sheet is then formatted and sorted, and columns not chosen are removed; in Summary mode,
' rows with a blank column E are removed too.
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Data.Odbc
Imports System.Text.RegularExpressions
Imports System.Security.Permissions
Imports System.Security
Imports System.Runtime
Imports System.IO
Imports System.Xml
Imports WINCER_PF
Partial Public Class Frm_PurcReg_Basic
    Inherits Form

    Private Sub PurchaseVouchers_MonthlyLedgerWise4AutoSeries()
        STartProgressBar()
        processThread.Show("Extracting the Results...Please wait...")
        ' Screen updating and alerts stay off while sheets are added and changed. Only the error
        ' paths in this method turn them back on: the connection-failure Catch restores screen
        ' updating, and the outer Catch restores both.
        xlApp.ScreenUpdating = False
        xlApp.DisplayAlerts = False

        ' The DataSource is cleared first because a DataGridView bound to a data source rejects
        ' Rows.Clear and Rows.Add. After this, the grid is filled only by Rows.Add below, so rows
        ' from an earlier run do not mix with this one.
        DGV_DisplayExt.DataSource = Nothing
        DGV_DisplayExt.Rows.Clear()




        Dim Result11 As String
        Dim SheetName As String

        ' i is declared Object and is used as the column counter in the width-capping loop near
        ' the end; j counts grid columns when the header row is written.
        Dim i As Object
        Dim j As Integer


        Try
            StartProgressBar1()
            ' Result11 holds one ledger's reply at a time and is overwritten for each checked
            ' ledger.
            Result11 = Nothing
            RequestXML = Nothing

            '-----------------------Fetch Tally Data------------------------------
            For Each li1 As Object In Chk_SelectLedger1.CheckedItems
                ' Each checked ledger is fetched and parsed on its own, and its rows are appended
                ' to the same grid. Before sorting, the grid holds the rows of all checked ledgers
                ' in the order they were checked.
                Ledger = li1.ToString
                ' Ledger is spliced into the CHILDOF element of the XML request below. "&" must
                ' become "&amp;", and quote characters are dropped so they cannot end the quoted
                ' value early. Each check below runs in turn, so every listed character found is
                ' handled.
                If Ledger.Contains("&") Then
                    Try
                        Ledger = Ledger.Replace("&", "&amp;")
                    Catch ex As Exception

                    End Try

                End If
                If Ledger.Contains("'") Then
                    Try
                        Ledger = Ledger.Replace("'", "")
                    Catch ex As Exception

                    End Try

                End If
                If Ledger.Contains("""") Then
                    Try
                        Ledger = Ledger.Replace("""", "")
                    Catch ex As Exception

                    End Try

                End If
                ' From here the listed accented capitals, then the small letters, are turned into
                ' decimal numeric character references, for example 'Â' into '&#194;' and 'â' into
                ' '&#226;'. After the reply arrives, the same references are searched for to
                ' decide which letter to put back.
                If Ledger.Contains("Â") Then
                    Try
                        Ledger = Ledger.Replace("Â", "&#194;")
                    Catch ex As Exception

                    End Try

                End If
                If Ledger.Contains("Ĉ") Then
                    Try
                        Ledger = Ledger.Replace("Ĉ", "&#264;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Ê") Then
                    Try
                        Ledger = Ledger.Replace("Ê", "&#202;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Ĝ") Then
                    Try
                        Ledger = Ledger.Replace("Ĝ", "&#284;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Ĥ") Then
                    Try
                        Ledger = Ledger.Replace("Ĥ", "&#292;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Î") Then
                    Try
                        Ledger = Ledger.Replace("Î", "&#206;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Ĵ") Then
                    Try
                        Ledger = Ledger.Replace("Ĵ", "&#308;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Ô") Then
                    Try
                        Ledger = Ledger.Replace("Ô", "&#212;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Ŝ") Then
                    Try
                        Ledger = Ledger.Replace("Ŝ", "&#348;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Û") Then
                    Try
                        Ledger = Ledger.Replace("Û", "&#219;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Ŵ") Then
                    Try
                        Ledger = Ledger.Replace("Ŵ", "&#372;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Ŷ") Then
                    Try
                        Ledger = Ledger.Replace("Ŷ", "&#374;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Ẑ") Then
                    Try
                        Ledger = Ledger.Replace("Ẑ", "&#7824;")
                    Catch ex As Exception

                    End Try


                End If
                If Ledger.Contains("â") Then
                    Try
                        Ledger = Ledger.Replace("â", "&#226;")
                    Catch ex As Exception

                    End Try

                End If
                If Ledger.Contains("ĉ") Then
                    Try
                        Ledger = Ledger.Replace("ĉ", "&#265;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("ê") Then
                    Try
                        Ledger = Ledger.Replace("ê", "&#234;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("ĝ") Then
                    Try
                        Ledger = Ledger.Replace("ĝ", "&#285;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("ĥ") Then
                    Try
                        Ledger = Ledger.Replace("ĥ", "&#293;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("î") Then
                    Try
                        Ledger = Ledger.Replace("î", "&#238;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("ĵ") Then
                    Try
                        Ledger = Ledger.Replace("ĵ", "&#309;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("ô") Then
                    Try
                        Ledger = Ledger.Replace("ô", "&#244;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("ŝ") Then
                    Try
                        Ledger = Ledger.Replace("ŝ", "&#349;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("û") Then
                    Try
                        Ledger = Ledger.Replace("û", "&#251;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("ŵ") Then
                    Try
                        Ledger = Ledger.Replace("ŵ", "&#373;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("ŷ") Then
                    Try
                        Ledger = Ledger.Replace("ŷ", "&#375;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("ẑ") Then
                    Try
                        Ledger = Ledger.Replace("ẑ", "&#7825;")
                    Catch ex As Exception

                    End Try
                Else
                    Ledger = Ledger
                End If

                Try
' The request asks for an XML export of the collection of vouchers that are children of the quoted
' ledger, limited to the Month_StartDate to Month_EndDate range, with the listed fields fetched.
' Both dates and the ledger name sit between literal double quotes, which is why quote characters
' were removed from Ledger above.
RequestXML = "<ENVELOPE>" & _
 "<HEADER>" & _
  "<VERSION>1</VERSION>" & _
  "<TALLYREQUEST>Export</TALLYREQUEST>" & _
  "<TYPE>Collection</TYPE>" & _
  "<ID>Vouchers of Party</ID>" & _
 "</HEADER>" & _
 "<BODY>" & _
  "<DESC>" & _
   "<STATICVARIABLES>" & _
   "<EXPLODEFLAG>Yes</EXPLODEFLAG>" & _
   "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & _
    "<SVFROMDATE TYPE=""Date"">""" & Month_StartDate & """</SVFROMDATE>" & _
    "<SVTODATE TYPE=""Date"">""" & Month_EndDate & """</SVTODATE>" & _
   "</STATICVARIABLES>" & _
   "<TDL>" & _
    "<TDLMESSAGE>" & _
     "<COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No"">" & _
      "<TYPE>VOUCHERS:LEDGER</TYPE>" & _
      "<CHILDOF>""" & Ledger & """</CHILDOF>" & _
      "<FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH>" & _
     "</COLLECTION>" & _
     "</TDLMESSAGE>" & _
   "</TDL>" & _
   "</DESC>" & _
  "</BODY>" & _
"</ENVELOPE>"

                    Result11 = Nothing
                    ' Response_TallyRequest takes no argument; the request reaches it only through
                    ' the RequestXML field, so that field must be set before this call. If the
                    ' call throws, the Catch below ends the whole method.
                    Result11 = Response_TallyRequest()

                    Try
                        If Ledger.Contains("&#194;") Then
                            Try
                                Result11 = Result11.Replace("?", "Â")
                            Catch ex As Exception

                            End Try
                            Try
                                Result11 = Result11.Replace("�", "Â")
                            Catch ex As Exception

                            End Try


                        ElseIf Ledger.Contains("&#264;") Then
                            Try
                                Result11 = Result11.Replace("?", "Ĉ")
                            Catch ex As Exception

                            End Try
                            Try
                                Result11 = Result11.Replace("�", "Ĉ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#202;") Then
                            Try
                                Result11 = Result11.Replace("?", "Ê")
                            Catch ex As Exception

                            End Try
                            Try
                                Result11 = Result11.Replace("�", "Ê")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#284;") Then
                            Try
                                Result11 = Result11.Replace("?", "Ĝ")
                            Catch ex As Exception

                            End Try
                            Try
                                Result11 = Result11.Replace("�", "Ĝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#292;") Then
                            Try
                                Result11 = Result11.Replace("?", "Ĥ")
                            Catch ex As Exception

                            End Try
                            Try
                                Result11 = Result11.Replace("�", "Ĥ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#206;") Then
                            Try
                                Result11 = Result11.Replace("?", "Î")
                            Catch ex As Exception

                            End Try
                            Try
                                Result11 = Result11.Replace("�", "Î")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#308;") Then
                            Try
                                Result11 = Result11.Replace("?", "Ĵ")
                            Catch ex As Exception

                            End Try
                            Try
                                Result11 = Result11.Replace("�", "Ĵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#212;") Then
                            Try
                                Result11 = Result11.Replace("?", "Ô")
                            Catch ex As Exception

                            End Try
                            Try
                                Result11 = Result11.Replace("�", "Ô")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#348;") Then
                            Try
                                Result11 = Result11.Replace("?", "Ŝ")
                            Catch ex As Exception

                            End Try
                            Try
                                Result11 = Result11.Replace("�", "Ŝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#219;") Then
                            Try
                                Result11 = Result11.Replace("?", "Û")
                            Catch ex As Exception

                            End Try
                            Try
                                Result11 = Result11.Replace("�", "Û")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#372;") Then
                            Try
                                Result11 = Result11.Replace("?", "Ŵ")
                            Catch ex As Exception

                            End Try
                            Try
                                Result11 = Result11.Replace("�", "Ŵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#374;") Then
                            Try
                                Result11 = Result11.Replace("?", "Ŷ")
                            Catch ex As Exception

                            End Try
                            Try
                                Result11 = Result11.Replace("�", "Ŷ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#7824;") Then
                            Try
                                Result11 = Result11.Replace("?", "Ẑ")
                            Catch ex As Exception

                            End Try
                            Try
                                Result11 = Result11.Replace("�", "Ẑ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#226;") Then
                            Try
                                Result11 = Result11.Replace("?", "â")
                            Catch ex As Exception

                            End Try
                            Try
                                Result11 = Result11.Replace("�", "â")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#265;") Then
                            Try
                                Result11 = Result11.Replace("?", "ĉ")
                            Catch ex As Exception

                            End Try
                            Try
                                Result11 = Result11.Replace("�", "ĉ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#234;") Then
                            Try
                                Result11 = Result11.Replace("?", "ê")
                            Catch ex As Exception

                            End Try
                            Try
                                Result11 = Result11.Replace("�", "ê")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#285;") Then
                            Try
                                Result11 = Result11.Replace("?", "ĝ")
                            Catch ex As Exception

                            End Try
                            Try
                                Result11 = Result11.Replace("�", "ĝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#293;") Then
                            Try
                                Result11 = Result11.Replace("?", "ĥ")
                            Catch ex As Exception

                            End Try
                            Try
                                Result11 = Result11.Replace("�", "ĥ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#238;") Then
                            Try
                                Result11 = Result11.Replace("?", "î")
                            Catch ex As Exception

                            End Try
                            Try
                                Result11 = Result11.Replace("�", "î")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#309;") Then
                            Try
                                Result11 = Result11.Replace("?", "ĵ")
                            Catch ex As Exception

                            End Try
                            Try
                                Result11 = Result11.Replace("�", "ĵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#244;") Then
                            Try
                                Result11 = Result11.Replace("?", "ô")
                            Catch ex As Exception

                            End Try
                            Try
                                Result11 = Result11.Replace("�", "ô")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#349;") Then
                            Try
                                Result11 = Result11.Replace("?", "ŝ")
                            Catch ex As Exception

                            End Try
                            Try
                                Result11 = Result11.Replace("�", "ŝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#251;") Then
                            Try
                                Result11 = Result11.Replace("?", "û")
                            Catch ex As Exception

                            End Try
                            Try
                                Result11 = Result11.Replace("�", "û")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#373;") Then
                            Try
                                Result11 = Result11.Replace("?", "ŵ")
                            Catch ex As Exception

                            End Try
                            Try
                                Result11 = Result11.Replace("�", "ŵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#375;") Then
                            Try
                                Result11 = Result11.Replace("?", "ŷ")
                            Catch ex As Exception

                            End Try
                            Try
                                Result11 = Result11.Replace("�", "ŷ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#7825;") Then
                            Try
                                Result11 = Result11.Replace("?", "ẑ")
                            Catch ex As Exception

                            End Try
                            Try
                                Result11 = Result11.Replace("�", "ẑ")
                            Catch ex As Exception

                            End Try
                        Else
                            Result11 = Result11.Replace("?", "")
                        End If
                    Catch ex As Exception

                    End Try
                    Try
                        HttpReplace()

                    Catch ex As Exception

                    End Try
                Catch ex As Exception
                    ' A failure while building the request or calling the server ends the method
                    ' at once. Rows already parsed for earlier ledgers stay in the grid, but no
                    ' sheet is written, and only screen updating is restored.
                    EndProgressBar()
                    MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    xlApp.ScreenUpdating = True

                    Exit Sub

                End Try

                Try
                    HttpReplace()

                Catch ex As Exception

                End Try


                EndProgressBar()
                ' The message shows Ledger in its escaped form, so a name such as 'A & B' appears
                ' as 'A &amp; B'.
                processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")
                ' Comparing a String with Nothing using = treats Nothing as an empty string, so
                ' both a missing and an empty reply match here. Either case returns from the whole
                ' method, so ledgers later in the checked list are not fetched and no sheet is
                ' created.
                If Result11 = Nothing Then
                    EndProgressBar()
                    Exit Sub
                End If

                '------------------------------------------------------------------


                Try
                    Dim token As [String] = Result11
                    ' Encoded line breaks and &quot; entities are removed before parsing. For
                    ' example "A&#13;&#10;B" becomes "AB", and a double quote inside a narration
                    ' or a name disappears.
                    Dim reg As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)

                    Dim c3 As [String] = reg.Replace(token, "")
                    Result11 = c3
                Catch ex As Exception

                End Try

                '------------------------------------------------------------------


                Try
                    Dim doc_Ven As New XmlDocument()

                    ' The reply is first parsed straight from the string. If that fails,
                    ' GetNewXMLFile is given the same text, and the document is then loaded from
                    ' test_Db.XML under pfFolderPath, the same file that is deleted near the end.
                    ' If that second load also fails, the Catch at the end of this block is
                    ' reached and all of this ledger's vouchers are skipped.
                    Try
                        doc_Ven.Load(New StringReader(Result11))
                    Catch ex As Exception
                        GetNewXMLFile(Result11)
                        doc_Ven.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")

                    End Try


                    ' Only VOUCHER elements directly under ENVELOPE/BODY/DATA/COLLECTION are read.
                    ' A reply with another shape gives an empty list and adds no rows for this
                    ' ledger.
                    Dim elemList_Ven As XmlNodeList = doc_Ven.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")
                    For Each elem_Ven As XmlNode In elemList_Ven

                        ' Per-voucher defaults: the text fields start empty, narration and date
                        ' start as Nothing, and isoptional starts as 'NO', so a voucher without
                        ' ISOPTIONAL is treated as not optional.
                        Dim vouchertype, voucherdate, voucherno, isoptional, partyName, narr, BillDate As String
                        vouchertype = ""
                        voucherdate = ""
                        voucherno = ""
                        partyName = ""
                        narr = Nothing
                        BillDate = Nothing
                        isoptional = "NO"

                        Try
                            ' DATE is read before the type check, and both sit in one Try. If DATE
                            ' or VOUCHERTYPENAME is missing, the exception jumps past the purchase
                            ' filter and the voucher number, so such a voucher still gets a row,
                            ' with an empty type.
                            voucherdate = elem_Ven.SelectSingleNode("DATE").InnerText
                            vouchertype = elem_Ven.SelectSingleNode("VOUCHERTYPENAME").InnerText

                            Try
                                ' Only vouchers whose type name contains 'purchase' in any letter
                                ' case are kept. For example, 'Purchase' and 'Purchase Return'
                                ' pass, while 'Sales' and 'Journal' are skipped and add no row.
                                If Not LCase(vouchertype).Contains("purchase") Then
                                    Continue For
                                End If
                            Catch ex As Exception

                            End Try

                            voucherno = elem_Ven.SelectSingleNode("VOUCHERNUMBER").InnerText
                            isoptional = elem_Ven.SelectSingleNode("ISOPTIONAL").InnerText

                            ' An optional voucher keeps its row but carries a marker in its
                            ' number: number '45' with ISOPTIONAL 'Yes' shows as '(Optional) 45'.
                            ' The comparison ignores case.
                            If (LCase(isoptional) = LCase("Yes")) Then
                                voucherno = "(Optional) " & voucherno
                            End If

                        Catch ex As Exception

                        End Try

                        Try
                            ' A missing PARTYNAME leaves partyName empty rather than stopping the
                            ' voucher.
                            partyName = elem_Ven.SelectSingleNode("PARTYNAME").InnerText

                        Catch ex As Exception

                        End Try

                        Try
                            narr = elem_Ven.SelectSingleNode("NARRATION").InnerText
                            narr = narr.Replace("&#13;&#10;", "")

                        Catch ex As Exception

                        End Try

                        Try
                            ' DATE is read as eight characters in year, month, day order. For
                            ' '20230415', CDate gets '15/04/2023', and the display text is '15',
                            ' then getMonthName's result for '04', then '2023'. The Catch builds
                            ' the same text, so a date CDate rejects still displays the same way.
                            ' Because the two tests are joined by Or, any non-null date, even an
                            ' empty one, enters the block. A date shorter than eight characters
                            ' makes the Catch's own Substring throw, which leaves this ledger's
                            ' voucher loop.
                            If (voucherdate IsNot Nothing) Or (voucherdate <> "") Then
                                BillDate = CDate(voucherdate.Substring(6, 2) & "/" & voucherdate.Substring(4, 2) & "/" & voucherdate.Substring(0, 4))

                                '-----------Billwise Bill Date Display dd mmm yyyy
                                BillDate = voucherdate.Substring(6, 2) & " " & getMonthName(voucherdate.Substring(4, 2)) & " " & voucherdate.Substring(0, 4)
                            End If
                        Catch ex As Exception
                            BillDate = voucherdate.Substring(6, 2) & " " & getMonthName(voucherdate.Substring(4, 2)) & " " & voucherdate.Substring(0, 4)

                        End Try

                        ' This is the voucher's first row, carrying date, type, number, party and
                        ' narration. Cells 1, 4 and 5 are filled by whichever entry comes first in
                        ' the three entry lists below. Grid columns: 0 date, 1 ledger, 2 type, 3
                        ' number, 4 negative amounts, 5 other amounts, 6 party, 7 narration, 8
                        ' parent, 9 primary group.
                        DGV_DisplayExt.Rows.Add()
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = BillDate

                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = vouchertype
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = voucherno
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(6).Value = partyName

                        ' Narration is written only on this first row; the extra rows added for
                        ' later entries of the same voucher leave cell 7 empty.
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(7).Value = narr


                        ' ind_ is shared by this list and the two that follow. So only the single
                        ' first entry across LEDGERENTRIES.LIST, ALLLEDGERENTRIES.LIST and the
                        ' inventory allocations fills the row above, and every later entry adds a
                        ' new row. A voucher with no entries in any of the three lists keeps one
                        ' row with no ledger or amount.
                        Dim elemList_LEDGENTRIES As XmlNodeList = elem_Ven.SelectNodes("LEDGERENTRIES.LIST")
                        Dim ind_ As Integer = 0
                        For Each LEDGER_ENTRIES As XmlNode In elemList_LEDGENTRIES
                            If ind_ = 0 Then
                                Dim ledgerName As String = ""
                                Dim amount As String = ""
                                Try
                                    ' If LEDGERNAME or AMOUNT is missing, the values stay empty.
                                    ' An empty amount has no '-', so the empty string goes to cell
                                    ' 5.
                                    ledgerName = LEDGER_ENTRIES.SelectSingleNode("LEDGERNAME").InnerText
                                    amount = LEDGER_ENTRIES.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try

                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = ledgerName
                                ' The sign picks the column: amount text containing '-' goes to
                                ' cell 4 without the sign, and anything else goes to cell 5. For
                                ' '-1500.00', cell 4 gets '1500.00'; for '1500.00', cell 5 gets
                                ' '1500.00'.
                                If amount.Contains("-") Then
                                    If amount.Contains("=") Then
                                        ' When the text contains '=', only the part after the
                                        ' first '=' is kept, and the '-₹ ' prefix is removed: 'X =
                                        ' -₹ 200' gives ' 200'. Leftover spaces and symbols are
                                        ' stripped in the cleanup pass that runs after all ledgers
                                        ' are read.
                                        Dim tempamt = amount.Split("="c)
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = tempamt(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = amount.Replace("-", "")
                                    End If
                                Else
                                    If amount.Contains("=") Then
                                        ' For a positive amount, ' ₹ ' with its spaces is dropped
                                        ' from the part after the first '=', so ' = ₹ 75' becomes
                                        ' '75'.
                                        Dim tempamt = amount.Split("="c)
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = tempamt(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = amount

                                    End If

                                End If
                            Else
                                ' Each later entry repeats date, type, number and party on its own
                                ' row, so every row still names its voucher once the sheet is
                                ' sorted and rows of one voucher are no longer together.
                                DGV_DisplayExt.Rows.Add()
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = BillDate

                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = vouchertype
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = voucherno
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(6).Value = partyName

                                Dim LedgerNm As String = ""
                                Dim Amount As String = ""
                                Try
                                    LedgerNm = LEDGER_ENTRIES.SelectSingleNode("LEDGERNAME").InnerText
                                    Amount = LEDGER_ENTRIES.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try

                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerNm
                                If Amount.Contains("-") Then
                                    If Amount.Contains("=") Then
                                        Dim tempamt = Amount.Split("="c)
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = tempamt(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount.Replace("-", "")
                                    End If
                                Else
                                    If Amount.Contains("=") Then
                                        Dim tempamt = Amount.Split("="c)
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = tempamt(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount

                                    End If

                                End If
                            End If
                            ind_ += 1
                        Next


                        Try
                            ' Here the rules above are repeated for ALLLEDGERENTRIES.LIST. This
                            ' list has its own Try, so a failure here ends only this list for the
                            ' voucher; the inventory allocations below are still read.
                            Dim elemList_ALLLEDGENTRIES As XmlNodeList = elem_Ven.SelectNodes("ALLLEDGERENTRIES.LIST")
                            For Each ALLLEDGER_ENTRIES As XmlNode In elemList_ALLLEDGENTRIES
                                If ind_ = 0 Then
                                    Dim ledgerName As String = ""
                                    Dim amount As String = ""
                                    Try
                                        ledgerName = ALLLEDGER_ENTRIES.SelectSingleNode("LEDGERNAME").InnerText
                                        amount = ALLLEDGER_ENTRIES.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try

                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = ledgerName
                                    If amount.Contains("-") Then
                                        If amount.Contains("=") Then
                                            Dim tempamt = amount.Split("="c)
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = tempamt(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = amount.Replace("-", "")
                                        End If
                                    Else
                                        If amount.Contains("=") Then
                                            Dim tempamt = amount.Split("="c)
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = tempamt(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = amount

                                        End If

                                    End If
                                Else
                                    DGV_DisplayExt.Rows.Add()
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = BillDate

                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = vouchertype
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = voucherno
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(6).Value = partyName

                                    Dim LedgerNm As String = ""
                                    Dim Amount As String = ""
                                    Try
                                        LedgerNm = ALLLEDGER_ENTRIES.SelectSingleNode("LEDGERNAME").InnerText
                                        Amount = ALLLEDGER_ENTRIES.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try

                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerNm
                                    If Amount.Contains("-") Then
                                        If Amount.Contains("=") Then
                                            Dim tempamt = Amount.Split("="c)
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = tempamt(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount.Replace("-", "")
                                        End If
                                    Else
                                        If Amount.Contains("=") Then
                                            Dim tempamt = Amount.Split("="c)
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = tempamt(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount

                                        End If

                                    End If
                                End If
                                ind_ += 1
                            Next
                        Catch ex As Exception

                        End Try

                        Try
                            ' Accounting allocations are read from under each
                            ' ALLINVENTORYENTRIES.LIST. Their ledger names and amounts are laid
                            ' out exactly as for the two lists above, continuing the same ind_
                            ' count.
                            Dim elemList_ALLInventoryLEDGENTRIES As XmlNodeList = elem_Ven.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                            For Each ALLInventoryALLOCATION_ENTRIES As XmlNode In elemList_ALLInventoryLEDGENTRIES
                                If ind_ = 0 Then
                                    Dim ledgerName As String = ""
                                    Dim amount As String = ""
                                    Try
                                        ledgerName = ALLInventoryALLOCATION_ENTRIES.SelectSingleNode("LEDGERNAME").InnerText
                                        amount = ALLInventoryALLOCATION_ENTRIES.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try

                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = ledgerName
                                    If amount.Contains("-") Then
                                        If amount.Contains("=") Then
                                            Dim tempamt = amount.Split("="c)
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = tempamt(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = amount.Replace("-", "")
                                        End If
                                    Else
                                        If amount.Contains("=") Then
                                            Dim tempamt = amount.Split("="c)
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = tempamt(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = amount

                                        End If

                                    End If
                                Else
                                    DGV_DisplayExt.Rows.Add()
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = BillDate

                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = vouchertype
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = voucherno
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(6).Value = partyName

                                    Dim LedgerNm As String = ""
                                    Dim Amount As String = ""
                                    Try
                                        LedgerNm = ALLInventoryALLOCATION_ENTRIES.SelectSingleNode("LEDGERNAME").InnerText
                                        Amount = ALLInventoryALLOCATION_ENTRIES.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try

                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerNm
                                    If Amount.Contains("-") Then
                                        If Amount.Contains("=") Then
                                            Dim tempamt = Amount.Split("="c)
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = tempamt(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount.Replace("-", "")
                                        End If
                                    Else
                                        If Amount.Contains("=") Then
                                            Dim tempamt = Amount.Split("="c)
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = tempamt(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount

                                        End If

                                    End If
                                End If
                                ind_ += 1
                            Next
                        Catch ex As Exception

                        End Try
                    Next

                Catch ex As Exception

                End Try
            Next


            ' The ODBC lookup runs only when Parent or PrimaryGroup is checked. Otherwise cells 8
            ' and 9 stay empty, and the sheet ranges used for sorting stop at column H.
            If (Chk_MW_Trans_Parent.Checked = True Or Chk_MW_Trans_PriGrp.Checked = True) Then
                Try
                    Dim MyConnection As New OdbcConnection
                    Dim Mydt As New DataTable

                    Try
                        ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN
                        ' is chosen to match the bitness of the running process. The ODBC driver
                        ' manager only sees DSNs registered for that bitness.
                        If IntPtr.Size = 4 Then ' 32 Bit
                            MyConnection = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                        ElseIf IntPtr.Size = 8 Then ' 64 Bit
                            MyConnection = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                        End If
                    Catch ex As Exception

                    End Try

                    Dim query1 = ""
                    ' The query returns one row per ledger with its name, parent and primary group
                    ' in that column order. The matching loop below reads them by index 0, 1 and
                    ' 2.
                    query1 = "Select $Name,$Parent,$_PrimaryGroup from ListofAllLedgers"


                    ' Open sits outside the Try/Finally, so a failed Open never reaches Close. Its
                    ' exception goes to the Catch at the end of this block, which shows the
                    ' message and leaves the grid without parent or group values.
                    MyConnection.Open()
                    Try
                        Dim mycmd1 As New OdbcDataAdapter(query1, MyConnection)
                        mycmd1.Fill(Mydt)
                    Finally
                        MyConnection.Close()
                    End Try

                    ' Every ledger row is compared with every grid row by name in lower case, so
                    ' the work grows with ledgers times grid rows. A grid row whose ledger name
                    ' matches gets the parent in cell 8 and the primary group in cell 9. If two
                    ' ledger rows differ only in case, the later one wins.
                    For Each MyRow As DataRow In Mydt.Rows
                        For r = 0 To DGV_DisplayExt.RowCount - 1
                            If LCase(MyRow(0)) = LCase(DGV_DisplayExt.Rows(r).Cells(1).Value) Then
                                DGV_DisplayExt.Rows(r).Cells(8).Value = MyRow(1)
                                DGV_DisplayExt.Rows(r).Cells(9).Value = MyRow(2)

                            End If
                        Next
                    Next
                Catch ex As Exception
                    MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Try
            End If

            '--------------To Remove - 
            Try
                ' After all ledgers are read, cells 4 and 5 are reduced to digits and decimal
                ' points, so the pasted values are plain numbers. Cell 4 loses every '-' first.
                For r = 0 To DGV_DisplayExt.Rows.Count - 1
                    If Not DGV_DisplayExt.Rows(r).Cells(4).Value Is Nothing Then
                        DGV_DisplayExt.Rows(r).Cells(4).Value = DGV_DisplayExt.Rows(r).Cells(4).Value.ToString.Replace("-", "")

                        Dim amt1 As String = DGV_DisplayExt.Rows(r).Cells(4).Value
                        ' A String compared with Nothing using <> is true only for a non-empty
                        ' string. An empty cell value therefore skips the character scan and is
                        ' written back unchanged.
                        If amt1 <> Nothing Then
                            ' Each character other than a digit or '.' is removed everywhere it
                            ' occurs, so ' 1,234.50 ' becomes '1234.50'. The For Each keeps
                            ' walking the string it started with even after amt1 is reassigned.
                            For Each Str As Char In amt1
                                Select Case Str
                                    Case "."c, "0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c
                                        ' Do nothing
                                        ' A decimal point and digits should not be removed
                                    Case Else
                                        amt1 = amt1.Replace(Str, String.Empty)
                                End Select
                            Next
                        End If
                        DGV_DisplayExt.Rows(r).Cells(4).Value = amt1
                    End If

                    If Not DGV_DisplayExt.Rows(r).Cells(5).Value Is Nothing Then
                        Dim amt1 As String = DGV_DisplayExt.Rows(r).Cells(5).Value
                        If amt1 <> Nothing Then
                            For Each Str As Char In amt1
                                Select Case Str
                                    Case "."c, "0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c
                                        ' Do nothing
                                        ' A decimal point and digits should not be removed
                                    Case Else
                                        amt1 = amt1.Replace(Str, String.Empty)
                                End Select
                            Next
                        End If
                        DGV_DisplayExt.Rows(r).Cells(5).Value = amt1
                    End If
                Next
            Catch ex As Exception

            End Try
            '--------------To Remove - -----Ends Here


            DGV_DisplayExt.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            ' These alignments affect only the grid's own display; the sheet's alignment is set
            ' separately after the paste.
            DGV_DisplayExt.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            ' GFName comes from MonthName and the Details/Summary choice. For example,
            ' 'AllVch_August' with Summary checked gives 'PurcReg_Sum_Aug'; some months keep the
            ' full name and others are shortened, as written. If MonthName matches none of these,
            ' or neither radio button is checked, GFName keeps whatever value it already had.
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


            ' With no rows at all, a sheet is still added and named, and its name is recorded in
            ' Ary_SelectedMonthNames. It holds only the text 'No Records Found', and the method
            ' then returns before any formatting, sorting or temp-file removal.
            If DGV_DisplayExt.RowCount = 0 Then

                ' Worksheets.Add with the first argument left out and the active sheet as the
                ' second places the new sheet after the active one. The new sheet becomes active,
                ' so every ActiveSheet reference that follows means it.
                xlApp.ActiveWorkbook.Worksheets.Add(, xlApp.ActiveWorkbook.Sheets(xlApp.ActiveSheet.Name))

                SheetName = GFName
                Dim sht As String
                Try
                    ' The name comes from ListOfSheetNames applied to GFName and is recorded in
                    ' Ary_SelectedMonthNames. If that call or the rename throws, the sheet keeps
                    ' Excel's default name and nothing is recorded.
                    sht = ListOfSheetNames(SheetName)
                    xlApp.ActiveSheet.Name = sht
                    Ary_SelectedMonthNames.Add(sht)
                Catch ex As Exception

                End Try

                Try
                    ' Clearing A1:XFD1048576 covers every cell of a sheet at the current Excel
                    ' grid size before the message is written.
                    xlApp.ActiveSheet.Range("A1:XFD1048576").Select
                    xlApp.Selection.ClearContents
                    xlApp.ActiveSheet.cells(1, 1).Value = "No Records Found"

                    xlApp.ActiveSheet.Columns.Autofit()
                    xlApp.ActiveSheet.Range("A1").Select()
                Catch ex As Exception

                End Try

                EndProgressBar()
                Exit Sub

            End If

            ' The normal path adds, names and records the sheet the same way as the empty case
            ' above.
            xlApp.ActiveWorkbook.Worksheets.Add(, xlApp.ActiveWorkbook.Sheets(xlApp.ActiveSheet.Name))

            SheetName = GFName
            Dim temp1 As String
            Try
                temp1 = ListOfSheetNames(SheetName)
                xlApp.ActiveSheet.Name = temp1
                Ary_SelectedMonthNames.Add(temp1)
            Catch ex As Exception

            End Try

            Try
                Delimiters()
            Catch ex As Exception

            End Try

            ' Row 1 gets the grid's header texts in column order. The data starts at row 2 because
            ' the clipboard copy below leaves headers out.
            For j = 0 To DGV_DisplayExt.Columns.Count - 1
                xlApp.ActiveSheet.cells(1, j + 1) = DGV_DisplayExt.Columns(j).HeaderText.ToString
            Next

            Dim xlWorkSheet As Object = xlApp.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value

            With xlWorkSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True

                ' The grid rows move in one paste instead of cell by cell. With headers excluded
                ' and all cells selected, GetClipboardContent gives tab-separated Unicode text,
                ' one line per grid row. That text replaces the clipboard contents and is pasted
                ' at A2 of the add-in application's active sheet.
                DGV_DisplayExt.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_DisplayExt.SelectAll()

                Dim result As String = TryCast(DGV_DisplayExt.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(result, TextDataFormat.UnicodeText)

                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Paste()
            End With
            ' releaseObject1 gets the local worksheet reference once the paste is done; later
            ' steps reach the sheet through xlApp.ActiveSheet again.
            releaseObject1(xlWorkSheet)


            xlApp.ActiveSheet.Tab.ColorIndex = 33

            xlApp.ActiveSheet.columns.autofit()


            ' Alignments are applied in order, so later settings replace earlier ones for the same
            ' cells: the used range is first top- and left-aligned, then row 1 is centred further
            ' down.
            xlApp.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            xlApp.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            xlApp.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

            ' Selecting row 2 before setting FreezePanes freezes the rows above it, so the header
            ' row stays visible while scrolling.
            xlApp.ActiveSheet.Rows(2).Select()
            xlApp.ActiveSheet.Application.ActiveWindow.FreezePanes = True


            '''----------------------------
            xlApp.ActiveSheet.cells(1, 1).select

            With xlApp.ActiveSheet.Cells(1, 1)
                .Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                .EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            End With

            With xlApp.ActiveSheet.cells(1, 1)
                .EntireRow.font.bold = True
            End With

            xlApp.ActiveSheet.columns.autofit()

            ' After autofit, any used column wider than 80 is capped at 80 and wraps text for the
            ' whole column, so long text grows downward instead of sideways. For example, a column
            ' autofitted to 140 becomes 80 wide with its text wrapped.
            For i = 0 To xlApp.ActiveSheet.UsedRange.Columns.Count - 1
                xlApp.ActiveSheet.cells(1, i + 1).entirecolumn.select()
                If xlApp.Selection.ColumnWidth > 80 Then
                    xlApp.Selection.ColumnWidth = 80
                    xlApp.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True

                End If

                xlApp.ActiveSheet.cells(1, i + 1).select()
            Next


            Try
                ' Column A (through the A2 selection) and columns D, E and F are right-aligned
                ' here. This overrides the left alignment given to the used range and to column A
                ' above.
                xlApp.ActiveSheet.Range("A2").Select()
                xlApp.Selection.entirecolumn.select()
                xlApp.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                xlApp.Cells(1, 4).entirecolumn.select()
                xlApp.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                xlApp.Cells(1, 5).entirecolumn.select()
                xlApp.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                xlApp.Cells(1, 6).entirecolumn.select()
                xlApp.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                xlApp.Cells(1, 1).select()

            Catch ex As Exception

            End Try

            Try
                ' Columns E and F hold the cleaned amounts from grid cells 4 and 5 and get the
                ' Comma number style.
                xlApp.ActiveSheet.Columns("E:F").EntireColumn.Select()
                xlApp.Selection.Style = "Comma"
            Catch ex As Exception

            End Try


            ' LastRow is the used range's row count, which equals the last row number because the
            ' data starts at A1.
            Dim LastRow As Integer = xlApp.ActiveSheet.UsedRange.Rows.Count
            Dim shtname As String = xlApp.ActiveSheet.Name
            Try
                If (Chk_MW_Trans_Parent.Checked = True Or Chk_MW_Trans_PriGrp.Checked = True) Then
                    ' Ten columns, A to J, are in play when Parent or PrimaryGroup was fetched,
                    ' otherwise eight columns, A to H. The same choice sets the sort range below.
                    xlApp.ActiveSheet.Range("A1:J" & LastRow & "").Select()
                Else
                    xlApp.ActiveSheet.Range("A1:H" & LastRow & "").Select()
                End If
                xlApp.ActiveSheet.Range("A2").Activate()

                '--------------A to Z Column Sorting--------------------

                xlApp.ActiveWorkbook.Worksheets(shtname & "").Sort.SortFields.Clear
                ' Earlier sort keys are cleared first. The rows are then ordered by columns A to F
                ' in that priority, each ascending by value, and row 1 is treated as a header and
                ' left in place.
                xlApp.ActiveWorkbook.Worksheets(shtname & "").Sort.SortFields.Add(Key:=xlApp.ActiveSheet.Range("A2:A" & LastRow & ""), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:= _
                         Excel.XlSortDataOption.xlSortNormal)
                xlApp.ActiveWorkbook.Worksheets(shtname & "").Sort.SortFields.Add(Key:=xlApp.ActiveSheet.Range("B2:B" & LastRow & ""), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:= _
                         Excel.XlSortDataOption.xlSortNormal)
                xlApp.ActiveWorkbook.Worksheets(shtname & "").Sort.SortFields.Add(Key:=xlApp.ActiveSheet.Range("C2:C" & LastRow & ""), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:= _
                         Excel.XlSortDataOption.xlSortNormal)
                xlApp.ActiveWorkbook.Worksheets(shtname & "").Sort.SortFields.Add(Key:=xlApp.ActiveSheet.Range("D2:D" & LastRow & ""), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:= _
                         Excel.XlSortDataOption.xlSortNormal)
                xlApp.ActiveWorkbook.Worksheets(shtname & "").Sort.SortFields.Add(Key:=xlApp.ActiveSheet.Range("E2:E" & LastRow & ""), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:= _
                         Excel.XlSortDataOption.xlSortNormal)
                xlApp.ActiveWorkbook.Worksheets(shtname & "").Sort.SortFields.Add(Key:=xlApp.ActiveSheet.Range("F2:F" & LastRow & ""), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:= _
                         Excel.XlSortDataOption.xlSortNormal)

                '-------------------------
                With xlApp.ActiveWorkbook.Worksheets(shtname & "").Sort

                    If Chk_MW_Trans_Parent.Checked = True Or Chk_MW_Trans_PriGrp.Checked = True Then
                        .SetRange(xlApp.ActiveSheet.Range("A1:J" & LastRow & ""))
                    Else
                        .SetRange(xlApp.ActiveSheet.Range("A1:H" & LastRow & ""))
                    End If

                    .Header = Excel.XlYesNoGuess.xlYes
                    .MatchCase = False
                    .Orientation = Excel.XlSortOrientation.xlSortColumns
                    .SortMethod = Excel.XlSortMethod.xlPinYin
                    .Apply()
                End With
                xlApp.ActiveSheet.Range("A1").Select()
                '--------------A to Z Column Sorting------Ends Here------------------

            Catch ex As Exception

            End Try

            Try
                ' Details keeps every row. Summary deletes each row whose column E is blank, so
                ' only rows with a value in the negative-amount column remain. When column E has
                ' no blank cells, SpecialCells throws and the Catch leaves the sheet as it is.
                If Rb_MW_Details.Checked = True Then
                ElseIf Rb_MW_Summary.Checked = True Then
                    Try

                        xlApp.ActiveSheet.Columns("E").SpecialCells(Excel.XlCellType.xlCellTypeBlanks).EntireRow.Delete()
                    Catch ex As Exception

                    End Try

                End If
            Catch ex As Exception

            End Try

            Try
                xlApp.ActiveSheet.Cells.Select
                xlApp.ScreenUpdating = False

                ' Columns are checked from 20 down to 1, so deleting one does not shift an
                ' unchecked column into the slot just examined. Each option left unticked removes
                ' the column whose header exactly matches 'PartyLedgerName', 'Narration',
                ' 'PrimaryGroup' or 'Parent'.
                Dim k As Integer = 20
                Do
                    If Not Chk_MW_PartyLedgerName.Checked Then
                        If xlApp.ActiveSheet.Cells(1, k).Value = "PartyLedgerName" Then
                            xlApp.ActiveSheet.Columns(k).Select
                            xlApp.Selection.delete()
                        End If
                    End If

                    If Not Chk_MW_Narration.Checked Then
                        If xlApp.ActiveSheet.Cells(1, k).Value = "Narration" Then
                            xlApp.ActiveSheet.Columns(k).Select
                            xlApp.Selection.delete()
                        End If
                    End If

                    If Not Chk_MW_Trans_PriGrp.Checked Then
                        If xlApp.ActiveSheet.Cells(1, k).Value = "PrimaryGroup" Then
                            xlApp.ActiveSheet.Columns(k).Select
                            xlApp.Selection.delete()
                        End If
                    End If

                    If Not Chk_MW_Trans_Parent.Checked Then
                        If xlApp.ActiveSheet.Cells(1, k).Value = "Parent" Then
                            xlApp.ActiveSheet.Columns(k).Select
                            xlApp.Selection.delete()
                        End If
                    End If
                    k = k - 1
                Loop Until k < 1
            Catch ex As Exception

            End Try

            '-------------------------------
            xlApp.ActiveSheet.cells(1, 1).select()

            EndProgressBar()
            Try
                ' The file loaded by the fallback parse above is deleted here; the early Exit Sub
                ' paths return before this step and leave it in place.
                If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try

            FreezeHeaderRow()
            xlApp.ActiveSheet.cells(1, 1).select()
            xlApp.ActiveSheet.Range("A1").Select()
            ' AutoFilter with no arguments on A1 adds filter buttons across the header row of the
            ' data block.
            xlApp.Selection.AutoFilter()
        Catch ex As Exception
            ' This Catch is the only place in the method that turns both screen updating and
            ' alerts back on.
            xlApp.ScreenUpdating = True
            xlApp.DisplayAlerts = True
        End Try

        '-Finish
        EndProgressBar()

        ' The header-row formatting runs after the Try on every path that reaches here, including
        ' after a caught exception. The earlier Exit Sub paths return before it.
        xlApp.ActiveSheet.Cells(1, 1).Select()
        With xlApp.ActiveSheet.Cells(1, 1)
            .Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            .EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
        End With

        With xlApp.ActiveSheet.cells(1, 1)
            .EntireRow.font.bold = True
        End With

    End Sub


End Class
