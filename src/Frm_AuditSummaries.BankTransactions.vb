' Builds a bank-transactions voucher worksheet. For each ledger in Chk_Grpledger, an XML export
' request is built, optionally with the Dtp_StartDate to Dtp_EndDate range, and the response is
' cleaned and parsed so that each VOUCHER becomes one or more rows of DGV_BankTransactions.
' Vouchers of type payroll are expanded into one row per pay head, summed across employees and
' balanced with a Salary Payable row; other vouchers get one row per ledger, all-ledger and
' inventory accounting entry. After the last ledger, the grid is pasted into a new sheet through
' the clipboard, then formatted, trimmed of some columns, filtered and renamed. Ledger,
' RequestXML, responseStr and the grid carry data from step to step, so the per-ledger steps must
' run in the order shown.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Xml


Partial Public Class Frm_AuditSummaries
    Inherits System.Windows.Forms.Form

    'Bank Transactions Summary
    Private Sub BankTransactions()

        ' Alerts and screen redraw are switched off for the whole run, so sheet adds, renames and
        ' column deletes neither prompt nor redraw. They are set back to True only in the outer
        ' Catch and on the no-records exit.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' The checked list is filled here before anything else, because the ledger loop below
        ' takes its ledger names only from Chk_Grpledger.
        LoadLedgers4BankTransactions() 'calling fucntion to add Bankledgers
        Try
            ' Every listed ledger is ticked, so CheckedItems below matches the whole list. An
            ' error while ticking is swallowed, and the loop then works with whatever ended up
            ' checked.
            For rowincheck = 0 To Chk_Grpledger.Items.Count - 1
                Chk_Grpledger.SetItemChecked(rowincheck, True)  ' Tick Ledger Group Name
            Next
        Catch ex As Exception
        End Try

        Try
            ' The progress bar is started once here. A differently named STartProgressBar is
            ' called again after each ledger's response, and EndProgressBar appears on each exit
            ' path.
            StartProgressBar1()
            ' responseStr is declared outside the ledger loop, so after the loop it still holds
            ' the last ledger's cleaned text. The final no-records check depends on this, and on
            ' the variable staying Nothing when the loop never runs.
            Dim responseStr As String = Nothing

            RequestXML = Nothing
            ' The grid is cleared only once, before the ledger loop, so rows from every ledger
            ' accumulate and end up together on one sheet.
            DGV_BankTransactions.Rows.Clear()

            For Each item In Chk_Grpledger.CheckedItems
                ' Ledger and RequestXML are not declared in this method. They are assigned on each
                ' pass just before Response_TallyRequest is called, which takes no arguments.
                Ledger = item.ToString
                ' Only names that contain an ampersand are rewritten. For example, "Cash & Bank"
                ' becomes "Cash &amp; Bank", and "A's & B" becomes "As &amp; B". A name without
                ' "&" keeps any apostrophes or double quotes it has.
                If Ledger.Contains("&") Then
                    Try
                        ' The name is concatenated into XML text, where a bare "&" would begin an
                        ' entity reference and make the request malformed, so it is escaped as
                        ' &amp;.
                        Ledger = Ledger.Replace("&", "&amp;")
                        Ledger = Ledger.Replace("'", "")
                        ' The name sits between literal double quotes inside CHILDOF, so an
                        ' embedded double quote would close that quoted value early; it is
                        ' removed.
                        Ledger = Ledger.Replace("""", "")
                    Catch ex As Exception
                    End Try
                Else : Ledger = Ledger
                End If

                Try


                    ' Both request bodies ask for the "Vouchers of Party" collection of type
                    ' VOUCHERS:LEDGER that are children of the quoted ledger, fetching
                    ' ALLLEDGERENTRIES.LIST, PARTYNAME and Narration with EXPLODEFLAG set to Yes.
                    ' This option puts no SVFROMDATE or SVTODATE into the request.
                    If Rb_TallyGateway.Checked = True Then
                        'For TallyPrime
                        RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>Vouchers of Party</ID></HEADER><BODY><DESC><STATICVARIABLES><EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No""><TYPE>VOUCHERS:LEDGER</TYPE><CHILDOF>""" & Ledger & """</CHILDOF><FETCH>ALLLEDGERENTRIES.LIST,PARTYNAME,Narration</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"

                    ElseIf Rb_Custom.Checked = True Then
                        ' The custom option adds SVFROMDATE and SVTODATE, built as day/month/year
                        ' from the two pickers without zero padding, so a single-digit day or
                        ' month stays a single digit. Each date is wrapped in literal double
                        ' quotes. If neither radio button is checked, RequestXML is not reassigned
                        ' on this pass.
                        RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>Vouchers of Party</ID></HEADER><BODY><DESC><STATICVARIABLES><SVFROMDATE TYPE=""Date"">""" & Dtp_StartDate.Value.Day & "/" & Dtp_StartDate.Value.Month & "/" & Dtp_StartDate.Value.Year & """</SVFROMDATE><SVTODATE TYPE=""Date"">""" & Dtp_EndDate.Value.Day & "/" & Dtp_EndDate.Value.Month & "/" & Dtp_EndDate.Value.Year & """</SVTODATE><EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No""><TYPE>VOUCHERS:LEDGER</TYPE><CHILDOF>""" & Ledger & """</CHILDOF><FETCH>ALLLEDGERENTRIES.LIST,PARTYNAME,Narration</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                    End If
                    responseStr = Nothing
                    ' responseStr is reset first, so if Response_TallyRequest throws, the previous
                    ' ledger's text is not left in place. The call's return value is the raw
                    ' response for this ledger.
                    responseStr = Response_TallyRequest()

                    Try
                        ' Every question mark is removed from the response. The Try absorbs the
                        ' NullReferenceException raised when the response is Nothing.
                        responseStr = responseStr.Replace("?", "")
                    Catch ex As Exception
                    End Try

                    Try
                        ' HttpReplace takes no arguments and is called both here and again after
                        ' this block. Any exception it raises is swallowed at each call.
                        HttpReplace()
                    Catch ex As Exception
                    End Try

                Catch ex As Exception
                    ' Any exception from building or sending the request lands here. The progress
                    ' bar ends, the message is shown, and the whole method returns at once, so
                    ' later ledgers are not fetched and no worksheet is created.
                    EndProgressBar()
                    MessageBox.Show("Error in Tally Connection: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub

                End Try

                Try
                    HttpReplace()
                Catch ex As Exception
                End Try

                ' Called on every ledger pass, after the request and before the response is
                ' examined.
                STartProgressBar()

                'Analysing if Null then Exit
                If responseStr = Nothing Then
                    ' In Visual Basic, comparing a String with = Nothing is also true for "". So
                    ' an empty response, as well as a missing one, ends the whole method here,
                    ' skipping the remaining ledgers and all sheet output.
                    EndProgressBar() : Exit Sub
                End If

                Try
                    Dim ch As String = responseStr
                    ' Encoded carriage-return and line-feed entities and &quot; are removed before
                    ' parsing, so multi-line text comes out on one line. For example,
                    ' "Line1&#13;&#10;Line2" becomes "Line1Line2", and quotation marks written as
                    ' &quot; disappear. The Regex is rebuilt with the Compiled option on every
                    ' ledger pass.
                    Dim rg As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    Dim x1 As String = rg.Replace(ch, "")
                    responseStr = x1
                Catch ex As Exception
                End Try

                Try
                    ' Character code 5 is a control character that XML 1.0 does not allow, so
                    ' XmlDocument.Load would reject the text. Each one is replaced with a space.
                    responseStr = responseStr.Replace(ChrW(5), " ")
                Catch ex As Exception
                End Try

                ' This Try wraps parsing and the whole voucher loop for one ledger. An exception
                ' not caught inside a voucher, such as one from the date fallback, stops the
                ' remaining vouchers of this ledger. The method still goes on to the cell clean-up
                ' and the next ledger.
                Try
                    Dim oXML As New Xml.XmlDocument
                    'Loading data
                    Try
                        ' The cleaned string is parsed directly first. If that fails,
                        ' GetNewXMLFile is given the same string and the document is read from the
                        ' fixed test_Db.XML path under pfFolderPath; that path is deleted near the
                        ' end of the method. If the second load also fails, no rows are added for
                        ' this ledger.
                        oXML.Load(New System.IO.StringReader(responseStr))
                    Catch ex As Exception
                        GetNewXMLFile(responseStr)
                        oXML.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                    End Try

                    '' Create node list of desired nodes
                    Dim VOUCHER As XmlNodeList = oXML.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")

                    ' VOUCHER holds only elements at /ENVELOPE/BODY/DATA/COLLECTION/VOUCHER, so a
                    ' response of any other shape gives an empty list and no rows. Of the fields
                    ' declared here, p1 ends up holding the VOUCHERNUMBER text, and Dat holds the
                    ' display date text.
                    Dim d1 As String = "" '' Date
                    Dim t1 As String = "" '' Trans_Type
                    Dim p1 As String = "" '' PartyLedgerName
                    Dim partyname As String = "" '' Party Name
                    Dim N1 As String = Nothing '' Narration
                    Dim Dat As String = Nothing '' Formatted Date
                    Dim add As String = "NO" '' Is Optional

                    'For looping the list
                    For Each xn2 As XmlNode In VOUCHER


                        ' Every field is reset at the start of each voucher because each lookup
                        ' below can fail on a missing node. Without the reset, a voucher lacking
                        ' NARRATION would show the previous voucher's narration.
                        d1 = "" '' Date
                        t1 = "" '' Trans_Type 
                        p1 = "" '' PartyLedgerName 
                        partyname = "" '' Party Name
                        N1 = Nothing  '' Narration
                        Dat = Nothing
                        add = "NO" '' Is Optional

                        Try
                            'add optional in trans type name
                            d1 = xn2.SelectSingleNode("DATE").InnerText
                            ' The four reads share one Try. .InnerText on a missing node throws
                            ' NullReferenceException, which skips every read after it. If
                            ' VOUCHERTYPENAME is missing, p1 also stays "". If only ISOPTIONAL is
                            ' missing, the number is kept without a prefix.
                            t1 = xn2.SelectSingleNode("VOUCHERTYPENAME").InnerText
                            p1 = xn2.SelectSingleNode("VOUCHERNUMBER").InnerText

                            add = xn2.SelectSingleNode("ISOPTIONAL").InnerText
                            ' The comparison ignores case, so "Yes" and "yes" both mark the
                            ' voucher. A voucher number "125" then shows as "(Optional)125".
                            If LCase(add) = LCase("Yes") Then
                                p1 = "(Optional)" + p1
                            End If
                        Catch ex As Exception

                        End Try

                        Try
                            ' Party name and narration each have their own Try, so if one is
                            ' missing only that field stays empty.
                            partyname = xn2.SelectSingleNode("PARTYNAME").InnerText
                        Catch ex As Exception
                        End Try

                        Try
                            N1 = xn2.SelectSingleNode("NARRATION").InnerText
                        Catch ex As Exception
                        End Try

                        Try
                            ' DATE is read as eight characters in year, month, day order:
                            ' characters 0 to 3 are the year, 4 to 5 the month and 6 to 7 the day.
                            ' The CDate result is overwritten on the next line, so the conversion
                            ' only decides which branch builds the same day, getMonthName(month),
                            ' year text, separated by spaces.
                            If d1 IsNot Nothing AndAlso d1 <> "" Then
                                Dat = CDate(d1.Substring(6, 2) & "/" & d1.Substring(4, 2) & "/" & d1.Substring(0, 4))
                                Dat = d1.Substring(6, 2) & " " & getMonthName(d1.Substring(4, 2)) & " " & d1.Substring(0, 4)
                            End If
                        Catch ex As Exception
                            ' The Catch rebuilds the same text. When DATE is shorter than eight
                            ' characters, Substring throws here as well, and that exception ends
                            ' the voucher loop for the whole ledger.
                            Dat = d1.Substring(6, 2) & " " & getMonthName(d1.Substring(4, 2)) & " " & d1.Substring(0, 4)
                        End Try

                        ' Vouchers whose type is "payroll" in any case take the pay-head path.
                        ' Every other type takes the ledger-entry path further below.
                        If LCase(t1) = LCase("payroll") Then
                            ' This is the row count before the voucher's first row is added, which
                            ' is also the index that row will get. The pay-head search and the
                            ' Salary Payable totals below only look at rows from this index on, so
                            ' earlier vouchers are never merged or summed in.
                            Dim presentrowcount = DGV_BankTransactions.RowCount
                            Try

                                Try
                                    DGV_BankTransactions.Refresh()
                                    ' ColumnCount is forced to 11 before every Rows.Add so that
                                    ' indexes 0 to 10 exist, and errors from this are ignored.
                                    ' Across all branches the columns are used as follows: 0 date
                                    ' text, 1 ledger or pay head, 2 voucher type, 3 voucher
                                    ' number, 4 amounts whose text had a minus sign, 5 the other
                                    ' amounts, 6 party name, 7 narration, 10 bank transaction
                                    ' type.
                                    DGV_BankTransactions.ColumnCount = 11
                                Catch ex As Exception
                                End Try

                                ' Only the voucher's first row carries the narration. Rows added
                                ' later for the same voucher repeat the date, type and number but
                                ' leave column 7 empty.
                                DGV_BankTransactions.Rows.Add()

                                DGV_BankTransactions.Rows(DGV_BankTransactions.RowCount - 1).Cells(0).Value = Dat
                                DGV_BankTransactions.Rows(DGV_BankTransactions.RowCount - 1).Cells(2).Value = t1
                                DGV_BankTransactions.Rows(DGV_BankTransactions.RowCount - 1).Cells(3).Value = p1
                                DGV_BankTransactions.Rows(DGV_BankTransactions.RowCount - 1).Cells(6).Value = partyname
                                DGV_BankTransactions.Rows(DGV_BankTransactions.RowCount - 1).Cells(7).Value = N1

                                ' Only EMPLOYEEENTRIES.LIST elements directly under the voucher's
                                ' CATEGORYENTRY.LIST elements are read. nodecount separates the
                                ' first employee from the later ones.
                                Dim xnList2222 As XmlNodeList = xn2.SelectNodes("CATEGORYENTRY.LIST/EMPLOYEEENTRIES.LIST")
                                Dim nodecount As Integer = 0
                                For Each node22 As XmlNode In xnList2222
                                    ' For the first employee, its first pay head fills the row
                                    ' just added, and each further pay head gets a new row of its
                                    ' own.
                                    If nodecount = 0 Then
                                        Dim xnList22 As XmlNodeList = node22.SelectNodes("PAYHEADALLOCATIONS.LIST")
                                        Dim nodecount1 As Integer = 0
                                        Dim PayheadName = ""
                                        Dim PayheadAmt = ""
                                        For Each node2 As XmlNode In xnList22
                                            If nodecount1 = 0 Then
                                                Try
                                                    PayheadName = node2.SelectSingleNode("PAYHEADNAME").InnerText
                                                    ' If AMOUNT is missing, PayheadAmt keeps its
                                                    ' previous value, or "" for the first pay head,
                                                    ' while PayheadName may already hold the new name.
                                                    PayheadAmt = node2.SelectSingleNode("AMOUNT").InnerText
                                                Catch ex As Exception
                                                End Try

                                                DGV_BankTransactions.Rows(DGV_BankTransactions.RowCount - 1).Cells(1).Value = PayheadName

                                                ' The sign decides the column: text containing "-"
                                                ' goes to column 4 with the sign dropped, and other
                                                ' text goes to column 5 unchanged. When "=" is
                                                ' present, only the piece after the first "=" is
                                                ' used, with "-₹ " or " ₹ " removed. For example,
                                                ' "-1500.00" gives 1500.00 in column 4, "2000.00"
                                                ' gives 2000.00 in column 5, and "X = -₹ 800" gives
                                                ' " 800" in column 4. The same rule is applied to
                                                ' every amount in this method.
                                                If PayheadAmt.Contains("-") Then
                                                    If PayheadAmt.Contains("=") Then
                                                        Dim split_PayheadAmt() As String = PayheadAmt.Split("=")
                                                        DGV_BankTransactions.Rows(DGV_BankTransactions.RowCount - 1).Cells(4).Value = split_PayheadAmt.GetValue(1).Replace("-₹ ", "")
                                                    Else : DGV_BankTransactions.Rows(DGV_BankTransactions.RowCount - 1).Cells(4).Value = PayheadAmt.Replace("-", "")
                                                    End If
                                                Else
                                                    If PayheadAmt.Contains("=") Then
                                                        Dim split_PayheadAmt() As String = PayheadAmt.Split("=")
                                                        DGV_BankTransactions.Rows(DGV_BankTransactions.RowCount - 1).Cells(5).Value = split_PayheadAmt.GetValue(1).Replace(" ₹ ", "")
                                                    Else : DGV_BankTransactions.Rows(DGV_BankTransactions.RowCount - 1).Cells(5).Value = PayheadAmt
                                                    End If
                                                End If

                                            Else
                                                ' Each later pay head of the first employee adds a
                                                ' row that repeats the date, type, number and party
                                                ' name.
                                                Try
                                                    DGV_BankTransactions.Refresh()
                                                    DGV_BankTransactions.ColumnCount = 11
                                                Catch ex As Exception
                                                End Try

                                                DGV_BankTransactions.Rows.Add()

                                                DGV_BankTransactions.Rows(DGV_BankTransactions.RowCount - 1).Cells(0).Value = Dat
                                                DGV_BankTransactions.Rows(DGV_BankTransactions.RowCount - 1).Cells(2).Value = t1
                                                DGV_BankTransactions.Rows(DGV_BankTransactions.RowCount - 1).Cells(3).Value = p1
                                                DGV_BankTransactions.Rows(DGV_BankTransactions.RowCount - 1).Cells(6).Value = partyname

                                                Try
                                                    PayheadName = node2.SelectSingleNode("PAYHEADNAME").InnerText
                                                    PayheadAmt = node2.SelectSingleNode("AMOUNT").InnerText
                                                Catch ex As Exception
                                                End Try

                                                DGV_BankTransactions.Rows(DGV_BankTransactions.RowCount - 1).Cells(1).Value = PayheadName

                                                If PayheadAmt.Contains("-") Then
                                                    If PayheadAmt.Contains("=") Then
                                                        Dim split_PayheadAmt() As String = PayheadAmt.Split("=")
                                                        DGV_BankTransactions.Rows(DGV_BankTransactions.RowCount - 1).Cells(4).Value = split_PayheadAmt.GetValue(1).Replace("-₹ ", "")
                                                    Else : DGV_BankTransactions.Rows(DGV_BankTransactions.RowCount - 1).Cells(4).Value = PayheadAmt.Replace("-", "")
                                                    End If
                                                Else
                                                    If PayheadAmt.Contains("=") Then
                                                        Dim split_PayheadAmt() As String = PayheadAmt.Split("=")
                                                        DGV_BankTransactions.Rows(DGV_BankTransactions.RowCount - 1).Cells(5).Value = split_PayheadAmt.GetValue(1).Replace(" ₹ ", "")
                                                    Else : DGV_BankTransactions.Rows(DGV_BankTransactions.RowCount - 1).Cells(5).Value = PayheadAmt
                                                    End If
                                                End If

                                            End If
                                            ' nodecount1 only separates the first pay head from
                                            ' the rest.
                                            nodecount1 = nodecount1 + 1
                                        Next
                                    Else
                                        ' For later employees, each pay head is matched by name
                                        ' against this voucher's rows and added into the existing
                                        ' row when found. Each pay head therefore ends up as one
                                        ' row, totalled over all employees.
                                        Dim xnList22 As XmlNodeList = node22.SelectNodes("PAYHEADALLOCATIONS.LIST")
                                        Dim nodecount1 As Integer = 0
                                        Dim PayheadName = ""
                                        Dim PayheadAmt = ""
                                        For Each node2 As XmlNode In xnList22

                                            Try
                                                PayheadName = node2.SelectSingleNode("PAYHEADNAME").InnerText
                                                PayheadAmt = node2.SelectSingleNode("AMOUNT").InnerText
                                            Catch ex As Exception
                                            End Try

                                            ' newrowneeded is True when a row with the same
                                            ' pay-head name already exists, and newrowindex is
                                            ' that row; in that case no row is added.
                                            Dim newrowneeded = False
                                            Dim newrowindex = 0
                                            ' The scan runs from presentrowcount to the current
                                            ' last row, so only this voucher's rows are matched
                                            ' and the first match wins. Cell 1 holds an Object, so
                                            ' the = comparison with the name is late-bound.
                                            For a = presentrowcount To DGV_BankTransactions.RowCount - 1
                                                If DGV_BankTransactions.Rows(a).Cells(1).Value = PayheadName Then
                                                    newrowneeded = True
                                                    newrowindex = a
                                                    Exit For
                                                Else : newrowneeded = False

                                                End If
                                            Next

                                            ' Amounts are added, not replaced. CDec of an empty
                                            ' cell gives 0, so a pay head that is a deduction for
                                            ' one employee and an earning for another fills both
                                            ' columns. For example, Basic at "-1000" and then
                                            ' "-1200" gives 2200 in column 4. Text that CDec
                                            ' cannot read throws into the voucher's Catch, and the
                                            ' rest of this voucher is not processed.
                                            If newrowneeded = True Then
                                                If PayheadAmt.Contains("-") Then
                                                    If PayheadAmt.Contains("=") Then
                                                        Dim split_PayheadAmt() As String = PayheadAmt.Split("=")
                                                        DGV_BankTransactions.Rows(newrowindex).Cells(4).Value = CDec(DGV_BankTransactions.Rows(newrowindex).Cells(4).Value) + CDec(split_PayheadAmt(1).Replace("-₹ ", ""))
                                                    Else : DGV_BankTransactions.Rows(newrowindex).Cells(4).Value = CDec(DGV_BankTransactions.Rows(newrowindex).Cells(4).Value) + CDec(PayheadAmt.Replace("-", ""))
                                                    End If
                                                Else
                                                    If PayheadAmt.Contains("=") Then
                                                        Dim split_PayheadAmt() As String = PayheadAmt.Split("=")
                                                        DGV_BankTransactions.Rows(newrowindex).Cells(5).Value = CDec(DGV_BankTransactions.Rows(newrowindex).Cells(5).Value) + CDec(split_PayheadAmt(1).Replace(" ₹ ", ""))
                                                    Else : DGV_BankTransactions.Rows(newrowindex).Cells(5).Value = CDec(DGV_BankTransactions.Rows(newrowindex).Cells(5).Value) + CDec(PayheadAmt)
                                                    End If
                                                End If

                                            Else
                                                ' A pay head not seen before gets a new row. Unlike
                                                ' the first employee's rows, this row has no party
                                                ' name in column 6.
                                                Try
                                                    DGV_BankTransactions.Refresh()
                                                    DGV_BankTransactions.ColumnCount = 11
                                                Catch ex As Exception
                                                End Try

                                                DGV_BankTransactions.Rows.Add()

                                                DGV_BankTransactions.Rows(DGV_BankTransactions.RowCount - 1).Cells(0).Value = Dat
                                                DGV_BankTransactions.Rows(DGV_BankTransactions.RowCount - 1).Cells(2).Value = t1
                                                DGV_BankTransactions.Rows(DGV_BankTransactions.RowCount - 1).Cells(3).Value = p1
                                                DGV_BankTransactions.Rows(DGV_BankTransactions.RowCount - 1).Cells(1).Value = PayheadName

                                                If PayheadAmt.Contains("-") Then
                                                    If PayheadAmt.Contains("=") Then
                                                        Dim split_PayheadAmt() As String = PayheadAmt.Split("=")
                                                        DGV_BankTransactions.Rows(DGV_BankTransactions.RowCount - 1).Cells(4).Value = split_PayheadAmt.GetValue(1).Replace("-₹ ", "")
                                                    Else : DGV_BankTransactions.Rows(DGV_BankTransactions.RowCount - 1).Cells(4).Value = PayheadAmt.Replace("-", "")
                                                    End If
                                                Else
                                                    If PayheadAmt.Contains("=") Then
                                                        Dim split_PayheadAmt() As String = PayheadAmt.Split("=")
                                                        DGV_BankTransactions.Rows(DGV_BankTransactions.RowCount - 1).Cells(5).Value = split_PayheadAmt.GetValue(1).Replace(" ₹ ", "")
                                                    Else : DGV_BankTransactions.Rows(DGV_BankTransactions.RowCount - 1).Cells(5).Value = PayheadAmt
                                                    End If
                                                End If


                                            End If

                                        Next
                                    End If
                                    nodecount = nodecount + 1
                                Next

                                ' newrowneeded2 becomes True when the voucher already has a
                                ' "Salary Payable" row, in any case. A balancing row is added only
                                ' when none exists.
                                Dim newrowneeded2 = False
                                For a = presentrowcount To DGV_BankTransactions.RowCount - 1
                                    If LCase(DGV_BankTransactions.Rows(a).Cells.Item(1).Value) = LCase("Salary Payable") Then
                                        newrowneeded2 = True
                                        Exit For
                                    End If
                                Next

                                If newrowneeded2 = False Then
                                    Try
                                        DGV_BankTransactions.Refresh()
                                        DGV_BankTransactions.ColumnCount = 11
                                    Catch ex As Exception
                                    End Try

                                    DGV_BankTransactions.Rows.Add()

                                    DGV_BankTransactions.Rows(DGV_BankTransactions.RowCount - 1).Cells(0).Value = Dat
                                    DGV_BankTransactions.Rows(DGV_BankTransactions.RowCount - 1).Cells(2).Value = t1
                                    DGV_BankTransactions.Rows(DGV_BankTransactions.RowCount - 1).Cells(3).Value = p1

                                    Dim totalResultamount As Decimal = 0
                                    Dim totalDeductamount As Decimal = 0
                                    ' The totals include the blank row just added, whose empty
                                    ' cells count as 0 under CDec. A cell CDec cannot read throws
                                    ' into the Catch below.
                                    For a = presentrowcount To DGV_BankTransactions.RowCount - 1
                                        totalResultamount = totalResultamount + CDec(DGV_BankTransactions.Rows(a).Cells.Item(4).Value)
                                        totalDeductamount = totalDeductamount + CDec(DGV_BankTransactions.Rows(a).Cells.Item(5).Value)
                                    Next

                                    DGV_BankTransactions.Rows(DGV_BankTransactions.RowCount - 1).Cells(1).Value = "Salary Payable"
                                    ' The difference goes to the column with the smaller total, so
                                    ' the voucher's two columns balance. For example, if column 4
                                    ' totals 2200 and column 5 totals 2500, 300 goes to column 4;
                                    ' with 3000 and 2500, 500 goes to column 5. A zero difference
                                    ' removes the row again.
                                    If totalResultamount - totalDeductamount < 0 Then
                                        DGV_BankTransactions.Rows(DGV_BankTransactions.RowCount - 1).Cells(4).Value = totalDeductamount - totalResultamount
                                    Else
                                        DGV_BankTransactions.Rows(DGV_BankTransactions.RowCount - 1).Cells(5).Value = totalResultamount - totalDeductamount
                                    End If
                                    If (totalResultamount - totalDeductamount) = 0 Then
                                        DGV_BankTransactions.Rows.RemoveAt(DGV_BankTransactions.RowCount - 1)
                                    End If

                                End If
                            Catch ex As Exception
                            End Try

                        Else
                            ' For non-payroll vouchers, the first row holds the narration. Entries
                            ' follow from three lists in order: LEDGERENTRIES.LIST, then
                            ' ALLLEDGERENTRIES.LIST, then
                            ' ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST.
                            Try

                                Try
                                    DGV_BankTransactions.Refresh()
                                    DGV_BankTransactions.ColumnCount = 11
                                Catch ex As Exception
                                End Try

                                DGV_BankTransactions.Rows.Add()

                                DGV_BankTransactions.Rows(DGV_BankTransactions.RowCount - 1).Cells(0).Value = Dat
                                DGV_BankTransactions.Rows(DGV_BankTransactions.RowCount - 1).Cells(2).Value = t1
                                DGV_BankTransactions.Rows(DGV_BankTransactions.RowCount - 1).Cells(3).Value = p1
                                DGV_BankTransactions.Rows(DGV_BankTransactions.RowCount - 1).Cells(6).Value = partyname
                                DGV_BankTransactions.Rows(DGV_BankTransactions.RowCount - 1).Cells(7).Value = N1


                                Dim xnList222 As XmlNodeList = xn2.SelectNodes("LEDGERENTRIES.LIST")
                                ' nodecount is shared by all three lists and never reset between
                                ' them. Only the very first entry found in any list fills the
                                ' voucher's first row, and every later entry, from whichever list,
                                ' adds a row. For example, two LEDGERENTRIES and one
                                ' ALLLEDGERENTRIES give three rows.
                                Dim nodecount As Integer = 0, LedName = "", LedAmt = ""
                                For Each node1 As XmlNode In xnList222
                                    If nodecount = 0 Then

                                        LedName = ""
                                        LedAmt = ""
                                        Try
                                            LedName = node1.SelectSingleNode("LEDGERNAME").InnerText
                                            ' Both values are reset just before these reads, so a
                                            ' missing node leaves "". A blank amount contains no
                                            ' "-" and goes to column 5 as "".
                                            LedAmt = node1.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception
                                        End Try

                                        DGV_BankTransactions.Rows(DGV_BankTransactions.RowCount - 1).Cells(1).Value = LedName

                                        If LedAmt.Contains("-") Then
                                            If LedAmt.Contains("=") Then
                                                Dim split_LedAmt() As String = LedAmt.Split("=")
                                                DGV_BankTransactions.Rows(DGV_BankTransactions.RowCount - 1).Cells(4).Value = split_LedAmt.GetValue(1).Replace("-₹ ", "")
                                            Else : DGV_BankTransactions.Rows(DGV_BankTransactions.RowCount - 1).Cells(4).Value = LedAmt.Replace("-", "")
                                            End If
                                        Else
                                            If LedAmt.Contains("=") Then
                                                Dim split_LedAmt() As String = LedAmt.Split("=")
                                                DGV_BankTransactions.Rows(DGV_BankTransactions.RowCount - 1).Cells(5).Value = split_LedAmt.GetValue(1).Replace(" ₹ ", "")
                                            Else : DGV_BankTransactions.Rows(DGV_BankTransactions.RowCount - 1).Cells(5).Value = LedAmt
                                            End If
                                        End If

                                    Else
                                        Try
                                            DGV_BankTransactions.Refresh()
                                            DGV_BankTransactions.ColumnCount = 11
                                        Catch ex As Exception
                                        End Try

                                        DGV_BankTransactions.Rows.Add()

                                        DGV_BankTransactions.Rows(DGV_BankTransactions.RowCount - 1).Cells(0).Value = Dat
                                        DGV_BankTransactions.Rows(DGV_BankTransactions.RowCount - 1).Cells(2).Value = t1
                                        DGV_BankTransactions.Rows(DGV_BankTransactions.RowCount - 1).Cells(3).Value = p1
                                        DGV_BankTransactions.Rows(DGV_BankTransactions.RowCount - 1).Cells(6).Value = partyname

                                        ' LedNa and LedAm are new for each entry, so a missing
                                        ' node gives an empty cell rather than the previous
                                        ' entry's value.
                                        Dim LedNa = ""
                                        Dim LedAm = ""

                                        Try
                                            LedNa = node1.SelectSingleNode("LEDGERNAME").InnerText
                                            LedAm = node1.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception
                                        End Try

                                        DGV_BankTransactions.Rows(DGV_BankTransactions.RowCount - 1).Cells(1).Value = LedNa
                                        If LedAm.Contains("-") Then
                                            If LedAm.Contains("=") Then
                                                Dim split_LedAm() As String = LedAm.Split("=")
                                                DGV_BankTransactions.Rows(DGV_BankTransactions.RowCount - 1).Cells(4).Value = split_LedAm.GetValue(1).Replace("-₹ ", "")
                                            Else : DGV_BankTransactions.Rows(DGV_BankTransactions.RowCount - 1).Cells(4).Value = LedAm.Replace("-", "")
                                            End If
                                        Else
                                            If LedAm.Contains("=") Then
                                                Dim split_LedAm() As String = LedAm.Split("=")
                                                DGV_BankTransactions.Rows(DGV_BankTransactions.RowCount - 1).Cells(5).Value = split_LedAm.GetValue(1).Replace(" ₹ ", "")
                                            Else : DGV_BankTransactions.Rows(DGV_BankTransactions.RowCount - 1).Cells(5).Value = LedAm
                                            End If
                                        End If

                                    End If
                                    nodecount = nodecount + 1
                                Next

                                Try
                                    ' Only entries from this list also record a bank transaction
                                    ' type in column 10. It is read from the first
                                    ' BANKALLOCATIONS.LIST/TRANSACTIONTYPE under the entry, and
                                    ' the cell is set to Nothing when that node is absent.
                                    Dim xnList444 As XmlNodeList = xn2.SelectNodes("ALLLEDGERENTRIES.LIST")
                                    For Each node1 As XmlNode In xnList444
                                        ' This branch is reached only when LEDGERENTRIES.LIST was
                                        ' empty, because nodecount still counts those entries.
                                        If nodecount = 0 Then
                                            Dim ALLLedName = ""
                                            Dim ALLLedAmt = ""
                                            Try
                                                ALLLedName = node1.SelectSingleNode("LEDGERNAME").InnerText
                                                ALLLedAmt = node1.SelectSingleNode("AMOUNT").InnerText
                                            Catch ex As Exception
                                            End Try

                                            DGV_BankTransactions.Rows(DGV_BankTransactions.RowCount - 1).Cells(1).Value = ALLLedName
                                            If ALLLedAmt.Contains("-") Then
                                                If ALLLedAmt.Contains("=") Then
                                                    Dim split_ALLLedAmt() As String = ALLLedAmt.Split("=")
                                                    DGV_BankTransactions.Rows(DGV_BankTransactions.RowCount - 1).Cells(4).Value = split_ALLLedAmt.GetValue(1).Replace("-₹ ", "")
                                                Else : DGV_BankTransactions.Rows(DGV_BankTransactions.RowCount - 1).Cells(4).Value = ALLLedAmt.Replace("-", "")
                                                End If
                                            Else
                                                If ALLLedAmt.Contains("=") Then
                                                    Dim split_ALLLedAmt() As String = ALLLedAmt.Split("=")
                                                    DGV_BankTransactions.Rows(DGV_BankTransactions.RowCount - 1).Cells(5).Value = split_ALLLedAmt.GetValue(1).Replace(" ₹ ", "")
                                                Else : DGV_BankTransactions.Rows(DGV_BankTransactions.RowCount - 1).Cells(5).Value = ALLLedAmt
                                                End If
                                            End If

                                            Dim TranTyp As String = Nothing
                                            Try
                                                TranTyp = node1.SelectSingleNode("BANKALLOCATIONS.LIST/TRANSACTIONTYPE").InnerText
                                            Catch ex As Exception
                                            End Try

                                            DGV_BankTransactions.Rows(DGV_BankTransactions.RowCount - 1).Cells(10).Value = TranTyp

                                        Else
                                            Try
                                                DGV_BankTransactions.Refresh()
                                                DGV_BankTransactions.ColumnCount = 11
                                            Catch ex As Exception
                                            End Try

                                            DGV_BankTransactions.Rows.Add()

                                            DGV_BankTransactions.Rows(DGV_BankTransactions.RowCount - 1).Cells(0).Value = Dat
                                            DGV_BankTransactions.Rows(DGV_BankTransactions.RowCount - 1).Cells(2).Value = t1
                                            DGV_BankTransactions.Rows(DGV_BankTransactions.RowCount - 1).Cells(3).Value = p1
                                            DGV_BankTransactions.Rows(DGV_BankTransactions.RowCount - 1).Cells(6).Value = partyname


                                            Dim ALLLedNa = ""
                                            Dim ALLLedAm = ""
                                            Try
                                                ALLLedNa = node1.SelectSingleNode("LEDGERNAME").InnerText
                                                ALLLedAm = node1.SelectSingleNode("AMOUNT").InnerText
                                            Catch ex As Exception
                                            End Try

                                            DGV_BankTransactions.Rows(DGV_BankTransactions.RowCount - 1).Cells(1).Value = ALLLedNa
                                            If ALLLedAm.Contains("-") Then
                                                If ALLLedAm.Contains("=") Then
                                                    Dim split_ALLLedAm() As String = ALLLedAm.Split("=")
                                                    DGV_BankTransactions.Rows(DGV_BankTransactions.RowCount - 1).Cells(4).Value = split_ALLLedAm.GetValue(1).Replace("-₹ ", "")
                                                Else : DGV_BankTransactions.Rows(DGV_BankTransactions.RowCount - 1).Cells(4).Value = ALLLedAm.Replace("-", "")
                                                End If
                                            Else
                                                If ALLLedAm.Contains("=") Then
                                                    Dim split_ALLLedAm() As String = ALLLedAm.Split("=")
                                                    DGV_BankTransactions.Rows(DGV_BankTransactions.RowCount - 1).Cells(5).Value = split_ALLLedAm.GetValue(1).Replace(" ₹ ", "")
                                                Else : DGV_BankTransactions.Rows(DGV_BankTransactions.RowCount - 1).Cells(5).Value = ALLLedAm
                                                End If
                                            End If

                                            Dim TranTyp As String = Nothing
                                            Try
                                                TranTyp = node1.SelectSingleNode("BANKALLOCATIONS.LIST/TRANSACTIONTYPE").InnerText
                                            Catch ex As Exception
                                            End Try

                                            DGV_BankTransactions.Rows(DGV_BankTransactions.RowCount - 1).Cells(10).Value = TranTyp

                                        End If
                                        nodecount = nodecount + 1
                                    Next
                                Catch ex As Exception
                                End Try

                                Try
                                    ' Accounting allocations nested under ALLINVENTORYENTRIES.LIST
                                    ' are added like the other entries but get no transaction type
                                    ' in column 10.
                                    Dim xnList44 As XmlNodeList = xn2.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                                    For Each node1 As XmlNode In xnList44
                                        ' This branch is reached only when neither of the two
                                        ' earlier lists had any entry.
                                        If nodecount = 0 Then
                                            Dim invltLNm = ""
                                            Dim invAmt = ""
                                            Try
                                                invltLNm = node1.SelectSingleNode("LEDGERNAME").InnerText
                                                invAmt = node1.SelectSingleNode("AMOUNT").InnerText
                                            Catch ex As Exception
                                            End Try

                                            DGV_BankTransactions.Rows(DGV_BankTransactions.RowCount - 1).Cells(1).Value = invltLNm

                                            If invAmt.Contains("-") Then
                                                If invAmt.Contains("=") Then
                                                    Dim split_invAmt() As String = invAmt.Split("=")
                                                    DGV_BankTransactions.Rows(DGV_BankTransactions.RowCount - 1).Cells(4).Value = split_invAmt.GetValue(1).Replace("-₹ ", "")
                                                Else : DGV_BankTransactions.Rows(DGV_BankTransactions.RowCount - 1).Cells(4).Value = invAmt.Replace("-", "")
                                                End If
                                            Else
                                                If invAmt.Contains("=") Then
                                                    Dim split_invAmt() As String = invAmt.Split("=")
                                                    DGV_BankTransactions.Rows(DGV_BankTransactions.RowCount - 1).Cells(5).Value = split_invAmt.GetValue(1).Replace(" ₹ ", "")
                                                Else : DGV_BankTransactions.Rows(DGV_BankTransactions.RowCount - 1).Cells(5).Value = invAmt
                                                End If
                                            End If

                                        Else
                                            Try
                                                DGV_BankTransactions.Refresh()
                                                DGV_BankTransactions.ColumnCount = 11
                                            Catch ex As Exception
                                            End Try

                                            DGV_BankTransactions.Rows.Add()

                                            DGV_BankTransactions.Rows(DGV_BankTransactions.RowCount - 1).Cells(0).Value = Dat
                                            DGV_BankTransactions.Rows(DGV_BankTransactions.RowCount - 1).Cells(2).Value = t1
                                            DGV_BankTransactions.Rows(DGV_BankTransactions.RowCount - 1).Cells(3).Value = p1
                                            DGV_BankTransactions.Rows(DGV_BankTransactions.RowCount - 1).Cells(6).Value = partyname

                                            Dim invltLNm = ""
                                            Dim invAmt = ""
                                            Try
                                                invltLNm = node1.SelectSingleNode("LEDGERNAME").InnerText
                                                invAmt = node1.SelectSingleNode("AMOUNT").InnerText
                                            Catch ex As Exception
                                            End Try

                                            DGV_BankTransactions.Rows(DGV_BankTransactions.RowCount - 1).Cells(1).Value = invltLNm

                                            If invAmt.Contains("-") Then
                                                If invAmt.Contains("=") Then
                                                    Dim split_invAmt() As String = invAmt.Split("=")
                                                    DGV_BankTransactions.Rows(DGV_BankTransactions.RowCount - 1).Cells(4).Value = split_invAmt.GetValue(1).Replace("-₹ ", "")
                                                Else : DGV_BankTransactions.Rows(DGV_BankTransactions.RowCount - 1).Cells(4).Value = invAmt.Replace("-", "")
                                                End If
                                            Else
                                                If invAmt.Contains("=") Then
                                                    Dim split_invAmt() As String = invAmt.Split("=")
                                                    DGV_BankTransactions.Rows(DGV_BankTransactions.RowCount - 1).Cells(5).Value = split_invAmt.GetValue(1).Replace(" ₹ ", "")
                                                Else : DGV_BankTransactions.Rows(DGV_BankTransactions.RowCount - 1).Cells(5).Value = invAmt
                                                End If
                                            End If

                                        End If
                                        nodecount = nodecount + 1
                                    Next
                                Catch ex As Exception
                                End Try

                            Catch ex As Exception
                            End Try

                        End If

                    Next

                Catch ex As Exception
                End Try

                ' The clean-up runs after every ledger over the whole grid, including rows from
                ' earlier ledgers. Repeating it does no harm, because cleaned text passes through
                ' unchanged.
                Try
                    For numrow = 0 To DGV_BankTransactions.Rows.Count - 1
                        If DGV_BankTransactions.Rows(numrow).Cells.Item(4).Value IsNot Nothing Then
                            ' Column 4 is first converted to text, so Decimal values written by
                            ' the payroll sums are cleaned too. Minus signs are dropped before the
                            ' character filter runs.
                            Dim temp = DGV_BankTransactions.Rows(numrow).Cells.Item(4).Value.ToString().Replace("-", "")
                            DGV_BankTransactions.Rows(numrow).Cells.Item(4).Value = temp
                            Dim tr As String = DGV_BankTransactions.Rows(numrow).Cells.Item(4).Value
                            If tr <> Nothing Then
                                ' Every character that is not a digit or "." is removed, so " 800"
                                ' becomes "800" and "1,500.00" becomes "1500.00". Reassigning tr
                                ' does not change the string being enumerated, so every character
                                ' of the original is visited. Empty text equals Nothing in this
                                ' test and is written back as it was.
                                For Each citer As Char In tr
                                    Select Case citer
                                        Case "0"c To "9"c, "."c
                                            ' Character is valid.
                                        Case Else
                                            ' Character is invalid.
                                            tr = tr.Replace(citer, String.Empty)

                                    End Select
                                Next
                            End If
                            DGV_BankTransactions.Rows(numrow).Cells.Item(4).Value = tr
                        End If

                        If DGV_BankTransactions.Rows(numrow).Cells.Item(5).Value IsNot Nothing Then
                            ' Column 5 gets the same filter without the explicit minus removal; a
                            ' "-" is stripped by the filter anyway. A Decimal total is converted
                            ' to text when assigned to the String.
                            Dim tr As String = DGV_BankTransactions.Rows(numrow).Cells.Item(5).Value
                            If tr <> Nothing Then
                                For Each citer As Char In tr
                                    Select Case citer
                                        Case "0"c To "9"c, "."c
                                            ' Character is valid.
                                        Case Else
                                            ' Character is invalid.
                                            tr = tr.Replace(citer, String.Empty)

                                    End Select
                                Next
                            End If
                            DGV_BankTransactions.Rows(numrow).Cells.Item(5).Value = tr
                        End If


                    Next

                Catch ex As Exception
                End Try

                Dim rowCt As Integer = DGV_BankTransactions.Rows.Count
                ' Columns 4 and 5, which hold the amounts, are right-aligned in the grid.
                DGV_BankTransactions.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                DGV_BankTransactions.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                GFName = "CashBank_Transactions"

            Next

            ' A new sheet is inserted even when no rows were collected, so the no-records path
            ' still leaves an empty sheet behind. The second argument of Worksheets.Add is the
            ' After position, and the added sheet becomes active, which is why ActiveSheet is
            ' renamed next.
            If DGV_BankTransactions.RowCount = 0 Then
                Dim NewSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim SheetName As String = "BankTrans_Vouchers"
                Try
                    ' The sheet name is "Vch_" followed by what ListOfSheetNames returns for
                    ' "BankTrans_Vouchers". On this path a failed rename is ignored, and the sheet
                    ' keeps its default name.
                    SheetFileName = ListOfSheetNames(SheetName)
                    Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
                Catch ex As Exception
                End Try

            Else

                Dim NewSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim SheetName As String = "BankTrans_Vouchers"
                Try
                    SheetFileName = ListOfSheetNames(SheetName)
                    Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
                Catch ex As Exception
                    ' If the rename fails, the current second of the clock is appended, for
                    ' example "Vch_" & SheetFileName & "37". If that name is also rejected, the
                    ' exception goes to the outer Catch, and the copy and formatting steps are
                    ' skipped.
                    Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName & Now.Second
                End Try

                Try
                    ' Delimiters is called before the grid is copied, and any error it raises is
                    ' ignored.
                    Delimiters() ' Calling function for the replacing , and " "
                Catch ex As Exception
                End Try

                For i1 = 0 To DGV_BankTransactions.Columns.Count - 1
                    ' Row 1 receives the grid's header texts, one per column, so the pasted data
                    ' has to start at row 2.
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i1 + 1) = DGV_BankTransactions.Columns(i1).HeaderText.ToString   'Assign datagirdview's columns into the workbook headers
                Next

                Dim xlsapp = Globals.ThisAddIn.Application.ActiveSheet
                Dim misval As Object = System.Reflection.Missing.Value

                With xlsapp
                    .Range("A1", misval).EntireRow.Font.Bold = True   ' For assigning bold in the headers in workbook.

                    ' The copy leaves out headers because row 1 already has them. SelectAll plus
                    ' GetClipboardContent gives tab-separated Unicode text of every cell.
                    DGV_BankTransactions.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    DGV_BankTransactions.SelectAll()
                    ' with selection and clippboardmode we copy the content of gridvew 
                    ' and paste it in the excel workbooks
                    Dim copiedData As String = TryCast(DGV_BankTransactions.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                    ' The text goes on the system clipboard, replacing whatever was there, and is
                    ' cleared again after the paste. Windows Forms clipboard calls require a
                    ' single-threaded apartment thread.
                    Clipboard.SetText(copiedData, TextDataFormat.UnicodeText)  ' this line store the copied datagridview content in local clipboard

                    ' The paste target runs from A2 to the column letter ConvertToLetter returns
                    ' for the grid's column count, on row RowCount + 1, since data starts one row
                    ' below the header. For example, 11 columns and 40 rows select down to row 41
                    ' of that column.
                    .Range("A2:" & ConvertToLetter(DGV_BankTransactions.ColumnCount) & DGV_BankTransactions.RowCount + 1, misval).Select()
                    .Paste()
                    Clipboard.Clear()
                End With
                ' releaseObject1 receives the sheet reference once the paste is done. Later steps
                ' reach the sheet again through ActiveSheet.
                releaseObject1(xlsapp)

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft


                ' Row 2 is selected before FreezePanes is set, so row 1 stays fixed while the data
                ' scrolls.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                ' Making bold in workbook headers
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                ' Each used column that is wider than 80 after AutoFit is capped at 80 and set to
                ' wrap text, so long cell text grows in height instead of width. The width is read
                ' from Selection, so the select must come before the check.
                For i11 = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i11 + 1).entirecolumn.select()
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, i11 + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i11 + 1).select

                Next

                Try
                    ' Column A and columns D, E and F are right-aligned, replacing the left
                    ' alignment given to the used range and to column A above. With the grid's
                    ' column order these are the date, the voucher number and the two amount
                    ' columns. Errors are ignored.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 1).Select()
                Catch ex As Exception
                End Try

            End If

            Try
                ' Columns E and F hold grid columns 4 and 5, the amounts, and get the built-in
                ' "Comma" number style. This also runs when no rows were copied.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception
            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Select
                Globals.ThisAddIn.Application.ScreenUpdating = False
                ' Columns 15 down to 1 are scanned, and a column is deleted when its row 1 holds
                ' one of five header texts. Scanning right to left means a deletion only shifts
                ' columns already checked. Within one y, each later test looks at the column that
                ' slid into place. Which columns go depends on the grid's header texts.
                For y = 15 To 1 Step -1

                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, y).Value = "PrimaryGroup" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(y).Select
                        Globals.ThisAddIn.Application.Selection.Delete
                    End If

                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, y).Value = "Parent" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(y).Select
                        Globals.ThisAddIn.Application.Selection.Delete
                    End If

                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, y).Value = "Narration" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(y).Select
                        Globals.ThisAddIn.Application.Selection.Delete
                    End If

                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, y).Value = "PartyLedgerName" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(y).Select
                        Globals.ThisAddIn.Application.Selection.Delete
                    End If

                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, y).Value = "Trans_Type" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(y).Select
                        Globals.ThisAddIn.Application.Selection.Delete
                    End If

                Next
            Catch ex As Exception
            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            Try
                ' The fallback file that parsing may have read is deleted once all ledgers are
                ' done, and an error while deleting it is ignored.
                If System.IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try

            Try
                ' Both calls are made on the active sheet's state after the column deletes, and
                ' any exception from either is ignored.
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception
            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            Try

                ' responseStr is still Nothing here only when the ledger loop never ran, because
                ' an empty response already returned from inside the loop. This happens when no
                ' ledger was checked. The form is closed and screen updating is restored before
                ' returning, with the empty sheet already added.
                If responseStr = Nothing Then
                    EndProgressBar()
                    MessageBox.Show("No records found", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Me.Close()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End If
            Catch ex As Exception
            End Try

            EndProgressBar()
        Catch ex As Exception
            ' An exception escaping the steps above restores screen updating and alerts. The lines
            ' right after this block switch both off again on every path that reaches them.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try

        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Dim header As String = Nothing
        ' A2 of the active sheet is read. If it holds the text "Date", row 2 is deleted and the
        ' rows below move up, leaving row 1 as the only row with that header text.
        header = Globals.ThisAddIn.Application.Range("A2").Value
        If header = "Date" Then
            Globals.ThisAddIn.Application.Rows("2:2").Select()
            Globals.ThisAddIn.Application.Selection.Delete(Shift:=XlDirection.xlUp)
            Globals.ThisAddIn.Application.Range("A1").Select()
        End If

        ' Del_EmpCol is called outside any Try, so an exception from it leaves the method before
        ' the filter and the final rename.
        Del_EmpCol()


        Try
            ' Add_Filter's errors are ignored, and the cursor is put back on A1 afterwards.
            Add_Filter()
            Globals.ThisAddIn.Application.Range("A1").Select()
        Catch ex As Exception
        End Try
        ' This fixed name replaces the "Vch_" name given earlier. Worksheet names must be unique
        ' within a workbook, so if a sheet with this name already exists, the rename throws here,
        ' and the exception is not caught in this method.
        Globals.ThisAddIn.Application.ActiveSheet.Name = "BankTransactions_Vch"
        ' EndProgressBar is called again at the very end, after the call inside the main Try.
        EndProgressBar()
    End Sub
End Class
