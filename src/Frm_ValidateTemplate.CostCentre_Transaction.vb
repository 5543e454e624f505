' Builds a cost-centre transaction report in the active Excel workbook from the accounting
' application's voucher export. One method drives the whole flow. It sends the request held in
' RequestXML through Response_TallyRequest, cleans the reply and loads it as XML, falling back to
' a per-user file written by GetNewXMLFile. It then fills DGV_Display1 and hands the grid to a new
' sheet through the clipboard. Shared fields tie the steps together: gReSecFld and gReFirstFld
' feed the log fields read by TCAAT_AddTo_Table, GFName and ALgReActualFuncName name the report,
' and Validate_ShtName receives the sheet name on the empty path. The labels StartHere, StartHere1
' and StartHere2 split the sheet work into an empty path and a data path, which meet again for the
' shared finishing steps.
Option Explicit On
Imports System.Xml
Imports System.IO
Imports System.Runtime.InteropServices.Marshal
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Interop

Partial Public Class Frm_ValidateTemplate
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Pulls every voucher from the accounting system and flattens each ledger entry's cost-centre
    ''' allocations into rows of DGV_Display1. It splits each amount into two columns by sign and
    ''' writes the grid to a new worksheet placed after the active one. If no response arrives, the
    ''' user sees a message and no sheet is added. An empty result or a parse failure ends in a
    ''' sheet that reads "No Records Found".
    ''' </summary>
    Sub CostCentre_Transaction()
        ' Everything below runs inside this Try. Any exception that escapes the inner handlers
        ' lands in the catch at the end, which stops the progress bar and switches ScreenUpdating
        ' and DisplayAlerts back on. The form is closed after the Try on either path.
        Try
            ' Starts the bar for the request phase. Each early exit below calls EndProgressBar
            ' before it leaves, so no early return leaves the bar running.
            STartProgressBar()
            ' Holds the reply text, and later the cleaned text. It stays Nothing until
            ' Response_TallyRequest returns, and both Nothing checks below depend on that.
            Dim tempstring As String = Nothing
            ' RequestXML is cleared and then rebuilt below, so when Response_TallyRequest runs,
            ' the field holds only this report's export request.
            RequestXML = Nothing
            Try
                ' Export request for a voucher collection in XML, where the doubled quotes are
                ' Visual Basic escapes for attribute quotes. The parser below also reads elements
                ' not named in FETCH: VOUCHERTYPENAME, VOUCHERNUMBER, ISOPTIONAL,
                ' ALLLEDGERENTRIES.LIST and inventory entries. If any of them is absent from the
                ' response, the related field keeps its default or that source yields no rows.
                RequestXML = "<ENVELOPE><HEADER> <VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>List of All Sales Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=""List of All Sales Vouchers"" ISMODIFY=""No"" ISFIXED=""No"" ISINITIALIZE=""No"" ISOPTION=""No"" ISINTERNAL=""No""><TYPE>Voucher</TYPE><FETCH>ADDRESS.LIST,DATE,PARTYNAME,LEDGERENTRIES.LIST,Narration</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                ' The copy into gReSecFld sits in its own Try, so a failure there cannot stop the
                ' request from being sent.
                Try
                    ' Kept so the same request text can be logged later through ALgReSecFld and
                    ' TCAAT_AddTo_Table.
                    gReSecFld = RequestXML
                Catch ex As Exception

                End Try


                ' Cleared again right before the call, so the checks that follow see only what
                ' this call returned.
                tempstring = Nothing
                ' Response_TallyRequest takes no arguments and returns the reply as one string. A
                ' Nothing or empty result is treated below as the application not being reachable.
                tempstring = Response_TallyRequest()

                ' HttpReplace runs in its own Try here and again after the request block. Any
                ' exception it raises is swallowed, so it never decides whether parsing goes
                ' ahead.
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try

                ' The empty-reply check has its own Try. If the message box or Close threw before
                ' Exit Sub, execution would continue with an empty tempstring, and the second
                ' Nothing check further down would then stop it.
                Try
                    ' "= Nothing" is also true for an empty string, so an empty response gets the
                    ' same message as no response.
                    If tempstring = Nothing Then
                        ' The bar is stopped before the message box, which waits for the user to
                        ' click OK before the method goes on.
                        EndProgressBar()
                        MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        ' ScreenUpdating is restored here because this exit bypasses both the
                        ' normal ending and the outer catch, which are the other places that
                        ' switch it back on.
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        ' Closing the form and leaving here skips parsing and sheet creation
                        ' entirely, so no worksheet is added.
                        Me.Close()
                        Exit Sub
                    End If
                Catch ex As Exception

                End Try

            Catch ex As Exception
                ' Any other failure while requesting ends quietly, with no message and no
                ' worksheet.
                EndProgressBar()
                ' Restores the same flag as the empty-reply exit. DisplayAlerts is not touched on
                ' either early exit.
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            ' A second HttpReplace call, made after the whole request block. Like the first, its
            ' failures are ignored.
            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            ' Stops the request-phase bar before cleaning. A new bar is started just before
            ' parsing.
            EndProgressBar()
            ' Leaving here shows no message and adds no sheet.
            If tempstring = Nothing Then
                EndProgressBar()
                Exit Sub
            End If

            ' If building or running the regex throws, tempstring keeps the uncleaned reply and
            ' parsing still goes ahead with it.
            Try
                Dim originalString As String = tempstring
                ' Encoded CR/LF pairs, lone CR or LF, and encoded double quotes are removed before
                ' parsing. Multi-line values such as narrations therefore arrive as one line, and
                ' quote marks vanish from all text. Example: "Paid&#13;&#10;cash" becomes
                ' "Paidcash".
                Dim replacePattern As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                ' Replace with an empty string removes every match, not just the first. The
                ' alternatives are tried left to right at each position, so an encoded CR/LF pair
                ' is removed as one match rather than as two separate ones.
                Dim targetString As String = replacePattern.Replace(originalString, "")
                tempstring = targetString
            Catch ex As Exception

            End Try

            ' The bar was stopped after the request and is shown again for parsing and sheet
            ' building.
            STartProgressBar()
            ' This Try covers both the load and the whole voucher loop. An exception that escapes
            ' the per-field handlers stops parsing for every remaining voucher and jumps to the
            ' empty-sheet path.
            Try
                ' A fresh document is created on each run, so nothing parsed by an earlier call is
                ' reused.
                Dim xmldok As XmlDocument = New XmlDocument
                Try
                    ' If the response is not well-formed XML, GetNewXMLFile receives the raw text.
                    ' The document is then loaded from test_Db.XML in the per-user folder. If that
                    ' load fails as well, the exception reaches the outer handler and the
                    ' empty-sheet path is taken.
                    xmldok.Load(New StringReader(tempstring))
                Catch ex As Exception
                    ' At this point tempstring is the text after the entity removal above, or the
                    ' original reply if that step failed. It is not the form returned before
                    ' cleaning.
                    GetNewXMLFile(tempstring)
                    xmldok.Load(pfFolderPath & "\PRISAREX\T_CAAT\" & System.Environment.UserName & "\" & "test_Db.XML")
                End Try


                ' Absolute path, so only vouchers at exactly this position are read. A response
                ' without this structure yields an empty grid and ends in "No Records Found".
                Dim COLLECTIONNodes As XmlNodeList = xmldok.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")
                ' Vouchers are handled in document order and rows are appended in that order, so
                ' the sheet follows the export's voucher order. The grid is not cleared before the
                ' loop, so these rows come after any rows it already holds.
                For Each objbranchNode As XmlNode In COLLECTIONNodes
                    ' All per-voucher values are declared inside the loop. Each voucher therefore
                    ' starts from these defaults, and nothing carries over from the previous
                    ' voucher.
                    Dim date1 As String = ""
                    Dim VoucherType As String = ""
                    Dim VoucherNo As String = ""
                    Dim PartyName As String = ""
                    ' Narration and changedDate1 start as Nothing rather than "". A voucher
                    ' without NARRATION or DATE leaves those cells holding Nothing, not an empty
                    ' string.
                    Dim Narration As String = Nothing
                    Dim changedDate1 As String = Nothing
                    ' Defaults to "NO", so a voucher whose ISOPTIONAL element is missing or was
                    ' never reached gets no "(Optional)" prefix.
                    Dim IsoptionalStr As String = "NO"
                    Try
                        ' These four reads share one Try. If one element is missing, that field
                        ' and every field after it keep their defaults. Without VOUCHERTYPENAME
                        ' the type stays "" and the voucher falls through to the final Else
                        ' branch. Without ISOPTIONAL the number keeps no prefix.
                        date1 = objbranchNode.SelectSingleNode("DATE").InnerText
                        VoucherType = objbranchNode.SelectSingleNode("VOUCHERTYPENAME").InnerText
                        VoucherNo = objbranchNode.SelectSingleNode("VOUCHERNUMBER").InnerText
                        IsoptionalStr = objbranchNode.SelectSingleNode("ISOPTIONAL").InnerText
                        ' Optional vouchers are marked in the number column, so "12" becomes
                        ' "(Optional)12". The comparison ignores case.
                        If LCase(IsoptionalStr) = LCase("Yes") Then
                            VoucherNo = "(Optional)" & VoucherNo
                        End If
                    Catch ex As Exception

                    End Try

                    ' PARTYNAME is read in its own Try, so a missing element leaves "" without
                    ' affecting the date, type or number read above.
                    Try
                        PartyName = objbranchNode.SelectSingleNode("PARTYNAME").InnerText
                    Catch ex As Exception

                    End Try

                    ' SelectSingleNode matches element names case-sensitively, so only a child
                    ' named exactly NARRATION is read. Any other spelling leaves Narration as
                    ' Nothing.
                    Try
                        Narration = objbranchNode.SelectSingleNode("NARRATION").InnerText
                    Catch ex As Exception

                    End Try

                    ' Only changedDate1 is ever written to the grid. date1 itself never reaches a
                    ' cell, so the yyyymmdd text does not appear on the sheet.
                    Try

                        ' date1 starts as "", so a voucher whose DATE was missing skips this. A DATE
                        ' shorter than 8 characters throws here and again in the catch below. That
                        ' leaves the voucher loop through the outer handler, so no further vouchers
                        ' are read and the sheet ends up as "No Records Found".
                        If date1 IsNot Nothing AndAlso date1 <> "" Then

                            ' DATE is read as yyyymmdd, so "20240315" gives day "15", month "03"
                            ' and year "2024". The CDate result is replaced on the next line.
                            ' changedDate1 therefore always ends up as text, such as "15 " &
                            ' getMonthName("03") & " 2024". When CDate rejects the day/month order
                            ' under the current culture, the catch builds the same text.
                            changedDate1 = CDate(date1.Substring(6, 2) & "/" & date1.Substring(4, 2) & "/" & date1.Substring(0, 4))
                            changedDate1 = date1.Substring(6, 2) & " " & getMonthName(date1.Substring(4, 2)) & " " & date1.Substring(0, 4)
                        End If
                    Catch ex As Exception
                        changedDate1 = date1.Substring(6, 2) & " " & getMonthName(date1.Substring(4, 2)) & " " & date1.Substring(0, 4)

                    End Try

                    ' The voucher type decides which ledger lists are read. Journal, receipt,
                    ' payment and contra read only ALLLEDGERENTRIES.LIST. Both sides are
                    ' lower-cased, so type names match in any case.
                    If LCase(VoucherType) = LCase("journal") Or LCase(VoucherType) = LCase("receipt") Or LCase(VoucherType) = LCase("payment") Or LCase(VoucherType) = LCase("contra") Then


                        ' The voucher row holds date, type, number, party and narration. Ledger,
                        ' category, cost centre and amount are filled later by the first
                        ' allocation, if any. Column map used throughout: 0 date, 1 ledger, 2
                        ' type, 3 number, 4 category, 5 cost centre, 6 amount, 8 narration, 9
                        ' party. Column 7 is filled only by the debit/credit split after parsing.
                        DGV_Display1.Rows.Add()
                        ' Every grid write in this method goes to row RowCount - 1, the grid's
                        ' last row. Which row a value lands in therefore depends only on when
                        ' Rows.Add was last called.
                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(0).Value = changedDate1
                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(2).Value = VoucherType
                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(3).Value = VoucherNo
                        ' Party goes in column 9 and narration in column 8, both after the amount
                        ' columns, so on the sheet they end up in J and I.
                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(9).Value = PartyName
                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(8).Value = Narration

                        ' The path is relative to this voucher node, so only its direct
                        ' ALLLEDGERENTRIES.LIST children are returned, in document order. If the
                        ' list is empty, the voucher row never gets a ledger name and is dropped
                        ' after parsing.
                        Dim nodes As XmlNodeList = objbranchNode.SelectNodes("ALLLEDGERENTRIES.LIST")
                        ' value is only ever compared with 0, so it just records whether this
                        ' voucher's first ledger entry has already been handled.
                        Dim value As Integer = 0
                        For Each innerobjbranchNode As XmlNode In nodes
                            ' Only the first ledger entry of a voucher (value = 0) writes into the
                            ' row already added for the voucher. Every later entry adds its own
                            ' row before its first cost-centre allocation. Example: entry 1 with
                            ' cost centres A and B, and entry 2 with C, gives three rows. The
                            ' first is the voucher row holding entry 1 and A, then a new row with
                            ' entry 1 and B, then a new row with entry 2 and C.
                            If value = 0 Then
                                Dim LedgerName As String = ""
                                Dim Amount1 As String = ""
                                Try
                                    LedgerName = innerobjbranchNode.SelectSingleNode("LEDGERNAME").InnerText
                                    Amount1 = innerobjbranchNode.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try
                                ' Cost centres are read only through CATEGORYALLOCATIONS.LIST. An
                                ' entry without it adds nothing beyond the row already added for
                                ' it.
                                Dim CategoryAllocationsNodes As XmlNodeList = innerobjbranchNode.SelectNodes("CATEGORYALLOCATIONS.LIST")

                                ' value1 belongs to the ledger entry, not to a category, so it
                                ' keeps counting across categories. Example: category X holding
                                ' cost centres A and B, then category Y holding C. A fills the
                                ' current row, B adds a row tagged X, and C adds a row tagged Y,
                                ' giving three rows in all.
                                Dim value1 As Integer = 0
                                For Each CategoryAllocationsobjbranchNode As XmlNode In CategoryAllocationsNodes

                                    Dim Category As String = ""
                                    Try
                                        Category = CategoryAllocationsobjbranchNode.SelectSingleNode("CATEGORY").InnerText
                                    Catch ex As Exception

                                    End Try

                                    ' A category with no COSTCENTREALLOCATIONS.LIST children adds
                                    ' no rows and leaves value1 unchanged. The next allocation
                                    ' found, even in a later category, is therefore still treated
                                    ' as the first.
                                    Dim CostCenterAllocationsNodes As XmlNodeList = CategoryAllocationsobjbranchNode.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                    For Each CostCenterAllocationsobjbranchNode As XmlNode In CostCenterAllocationsNodes

                                        Dim CCName As String = ""
                                        Dim CCamount As String = ""
                                        ' The first allocation of the entry (value1 = 0) fills the
                                        ' current last row. Each later allocation, in this category
                                        ' or a later one, adds a row and copies date, type, number
                                        ' and party into it. Narration is not copied, so it appears
                                        ' only on the voucher's first row.
                                        If value1 = 0 Then
                                            ' NAME and AMOUNT share one Try. If NAME is missing,
                                            ' AMOUNT is never read and both stay "". If only
                                            ' AMOUNT is missing, the name is kept and the amount
                                            ' stays "".
                                            Try
                                                CCName = CostCenterAllocationsobjbranchNode.SelectSingleNode("NAME").InnerText
                                                CCamount = CostCenterAllocationsobjbranchNode.SelectSingleNode("AMOUNT").InnerText
                                            Catch ex As Exception

                                            End Try

                                            ' LedgerName is "" when LEDGERNAME was missing. An
                                            ' empty string is not Nothing, so such a row survives
                                            ' the cleanup after parsing. The row is then kept with
                                            ' a blank ledger name.
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(1).Value = LedgerName
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(4).Value = Category
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(5).Value = CCName
                                            ' The amount is stored as the text read from the XML,
                                            ' sign included. It is split into the two amount
                                            ' columns only after every voucher has been parsed.
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(6).Value = CCamount
                                        Else
                                            ' A later allocation never overwrites the row already
                                            ' filled. It gets a fresh row, which from then on is
                                            ' the target of RowCount - 1.
                                            DGV_Display1.Rows.Add()


                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(0).Value = changedDate1
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(2).Value = VoucherType
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(3).Value = VoucherNo

                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(9).Value = PartyName


                                            Try
                                                CCName = CostCenterAllocationsobjbranchNode.SelectSingleNode("NAME").InnerText
                                                CCamount = CostCenterAllocationsobjbranchNode.SelectSingleNode("AMOUNT").InnerText
                                            Catch ex As Exception

                                            End Try

                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(1).Value = LedgerName
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(4).Value = Category
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(5).Value = CCName
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(6).Value = CCamount
                                        End If

                                        ' Incremented even when the NAME or AMOUNT read failed, so
                                        ' a broken allocation still counts, and the next
                                        ' allocation gets a row of its own.
                                        value1 = value1 + 1
                                    Next
                                Next
                            Else
                                ' Every ledger entry after the first starts its own row. If the
                                ' entry has no cost-centre allocation, the row never gets a ledger
                                ' name and is removed after parsing.
                                DGV_Display1.Rows.Add()


                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(0).Value = changedDate1
                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(2).Value = VoucherType
                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(3).Value = VoucherNo
                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(9).Value = PartyName
                                Dim LedgerName As String = ""
                                Dim Amount1 As String = ""
                                Try
                                    LedgerName = innerobjbranchNode.SelectSingleNode("LEDGERNAME").InnerText
                                    Amount1 = innerobjbranchNode.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try

                                Dim CategoryAllocationsNodes As XmlNodeList = innerobjbranchNode.SelectNodes("CATEGORYALLOCATIONS.LIST")

                                ' value1 starts again at 0 for this entry. Its first allocation
                                ' therefore fills the row added for the entry just above, instead
                                ' of adding another row.
                                Dim value1 As Integer = 0
                                For Each CategoryAllocationsobjbranchNode As XmlNode In CategoryAllocationsNodes

                                    Dim Category As String = ""
                                    Try
                                        Category = CategoryAllocationsobjbranchNode.SelectSingleNode("CATEGORY").InnerText
                                    Catch ex As Exception

                                    End Try

                                    Dim CostCenterAllocationsNodes As XmlNodeList = CategoryAllocationsobjbranchNode.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                    For Each CostCenterAllocationsobjbranchNode As XmlNode In CostCenterAllocationsNodes

                                        Dim CCName As String = ""
                                        Dim CCamount As String = ""
                                        If value1 = 0 Then
                                            Try
                                                CCName = CostCenterAllocationsobjbranchNode.SelectSingleNode("NAME").InnerText
                                                CCamount = CostCenterAllocationsobjbranchNode.SelectSingleNode("AMOUNT").InnerText
                                            Catch ex As Exception

                                            End Try

                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(1).Value = LedgerName
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(4).Value = Category
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(5).Value = CCName
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(6).Value = CCamount
                                        Else
                                            ' Second and later allocations of a non-first entry
                                            ' each add a row below the entry's row, in the order
                                            ' they appear in the XML.
                                            DGV_Display1.Rows.Add()


                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(0).Value = changedDate1
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(2).Value = VoucherType
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(3).Value = VoucherNo

                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(9).Value = PartyName

                                            Try
                                                CCName = CostCenterAllocationsobjbranchNode.SelectSingleNode("NAME").InnerText
                                                CCamount = CostCenterAllocationsobjbranchNode.SelectSingleNode("AMOUNT").InnerText
                                            Catch ex As Exception

                                            End Try

                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(1).Value = LedgerName
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(4).Value = Category
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(5).Value = CCName
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(6).Value = CCamount
                                        End If

                                        value1 = value1 + 1
                                    Next
                                Next
                            End If
                            ' value rises for every entry, even one with no allocation. Example:
                            ' entry E1 has no cost centres and entry E2 has cost centre A. E1
                            ' writes nothing, so the voucher row gets no ledger and is removed
                            ' later, taking the narration with it. E2 then adds its own row
                            ' holding A.
                            value = value + 1
                        Next


                    ElseIf LCase(VoucherType) = LCase("sales") Then

                        ' Sales branch: the voucher row is built the same way as in the journal
                        ' branch. The two later sources each sit in their own Try, so a failure
                        ' there drops only the rest of that source for this voucher.
                        DGV_Display1.Rows.Add()
                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(0).Value = changedDate1
                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(2).Value = VoucherType
                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(3).Value = VoucherNo

                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(9).Value = PartyName
                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(8).Value = Narration

                        ' Sales vouchers read three sources in turn: LEDGERENTRIES.LIST, then
                        ' ALLLEDGERENTRIES.LIST, then the accounting allocations under inventory
                        ' entries. value is not reset between them. So only the very first entry
                        ' found across all three fills the voucher row, and every other entry
                        ' starts a row of its own.
                        Dim nodes As XmlNodeList = objbranchNode.SelectNodes("LEDGERENTRIES.LIST")
                        Dim value As Integer = 0
                        ' Example of the shared count across sources: LEDGERENTRIES.LIST holds one
                        ' entry with cost centre A, and ALLLEDGERENTRIES.LIST holds one entry with
                        ' cost centre B. A fills the voucher row. value is then 1, so B goes to a
                        ' new row added by the ALLLEDGERENTRIES.LIST pass.
                        For Each innerobjbranchNode As XmlNode In nodes
                            ' Same placement rule as the journal branch. Because value keeps
                            ' counting through the next two sources, this test matters only for
                            ' the first source that has entries.
                            If value = 0 Then
                                Dim LedgerName As String = ""
                                Dim Amount1 As String = ""
                                Try
                                    LedgerName = innerobjbranchNode.SelectSingleNode("LEDGERNAME").InnerText
                                    Amount1 = innerobjbranchNode.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try


                                ' Only the CATEGORYALLOCATIONS.LIST children of this entry are
                                ' read. Allocations placed anywhere else inside the entry produce
                                ' no rows.
                                Dim CategoryAllocationsNodes As XmlNodeList = innerobjbranchNode.SelectNodes("CATEGORYALLOCATIONS.LIST")

                                Dim value1 As Integer = 0
                                For Each CategoryAllocationsobjbranchNode As XmlNode In CategoryAllocationsNodes

                                    Dim Category As String = ""
                                    Try
                                        Category = CategoryAllocationsobjbranchNode.SelectSingleNode("CATEGORY").InnerText
                                    Catch ex As Exception

                                    End Try

                                    Dim CostCenterAllocationsNodes As XmlNodeList = CategoryAllocationsobjbranchNode.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                    For Each CostCenterAllocationsobjbranchNode As XmlNode In CostCenterAllocationsNodes

                                        Dim CCName As String = ""
                                        Dim CCamount As String = ""
                                        If value1 = 0 Then
                                            Try
                                                CCName = CostCenterAllocationsobjbranchNode.SelectSingleNode("NAME").InnerText
                                                CCamount = CostCenterAllocationsobjbranchNode.SelectSingleNode("AMOUNT").InnerText
                                            Catch ex As Exception

                                            End Try

                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(1).Value = LedgerName
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(4).Value = Category
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(5).Value = CCName
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(6).Value = CCamount
                                        Else
                                            DGV_Display1.Rows.Add()

                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(0).Value = changedDate1
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(2).Value = VoucherType
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(3).Value = VoucherNo

                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(9).Value = PartyName


                                            Try
                                                CCName = CostCenterAllocationsobjbranchNode.SelectSingleNode("NAME").InnerText
                                                CCamount = CostCenterAllocationsobjbranchNode.SelectSingleNode("AMOUNT").InnerText
                                            Catch ex As Exception

                                            End Try

                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(1).Value = LedgerName
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(4).Value = Category
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(5).Value = CCName
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(6).Value = CCamount
                                        End If

                                        value1 = value1 + 1
                                    Next
                                Next
                            Else
                                ' Reached for the second and later entries of the
                                ' LEDGERENTRIES.LIST pass. Each one gets a row before any of its
                                ' allocations are read.
                                DGV_Display1.Rows.Add()


                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(0).Value = changedDate1
                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(2).Value = VoucherType
                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(3).Value = VoucherNo

                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(9).Value = PartyName
                                Dim LedgerName As String = ""
                                Dim Amount1 As String = ""
                                Try
                                    LedgerName = innerobjbranchNode.SelectSingleNode("LEDGERNAME").InnerText
                                    Amount1 = innerobjbranchNode.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try


                                Dim CategoryAllocationsNodes As XmlNodeList = innerobjbranchNode.SelectNodes("CATEGORYALLOCATIONS.LIST")

                                Dim value1 As Integer = 0
                                For Each CategoryAllocationsobjbranchNode As XmlNode In CategoryAllocationsNodes

                                    Dim Category As String = ""
                                    Try
                                        Category = CategoryAllocationsobjbranchNode.SelectSingleNode("CATEGORY").InnerText
                                    Catch ex As Exception

                                    End Try

                                    Dim CostCenterAllocationsNodes As XmlNodeList = CategoryAllocationsobjbranchNode.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                    For Each CostCenterAllocationsobjbranchNode As XmlNode In CostCenterAllocationsNodes

                                        Dim CCName As String = ""
                                        Dim CCamount As String = ""
                                        If value1 = 0 Then
                                            Try
                                                CCName = CostCenterAllocationsobjbranchNode.SelectSingleNode("NAME").InnerText
                                                CCamount = CostCenterAllocationsobjbranchNode.SelectSingleNode("AMOUNT").InnerText
                                            Catch ex As Exception

                                            End Try

                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(1).Value = LedgerName
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(4).Value = Category
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(5).Value = CCName
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(6).Value = CCamount
                                        Else
                                            DGV_Display1.Rows.Add()


                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(0).Value = changedDate1
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(2).Value = VoucherType
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(3).Value = VoucherNo

                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(9).Value = PartyName

                                            Try
                                                CCName = CostCenterAllocationsobjbranchNode.SelectSingleNode("NAME").InnerText
                                                CCamount = CostCenterAllocationsobjbranchNode.SelectSingleNode("AMOUNT").InnerText
                                            Catch ex As Exception

                                            End Try

                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(1).Value = LedgerName
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(4).Value = Category
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(5).Value = CCName
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(6).Value = CCamount
                                        End If

                                        value1 = value1 + 1
                                    Next
                                Next
                            End If
                            ' After this pass, value equals the number of LEDGERENTRIES.LIST
                            ' entries. Any nonzero count sends every entry of the next two passes
                            ' through their Else branches.
                            value = value + 1
                        Next

                        Try

                            ' value carries over from the LEDGERENTRIES.LIST pass, so entries here
                            ' fill the voucher row only when that pass found nothing.
                            Dim nodes1 As XmlNodeList = objbranchNode.SelectNodes("ALLLEDGERENTRIES.LIST")
                            Dim item8 As XmlNode
                            For Each item8 In nodes1

                                If value = 0 Then
                                    Dim LedgerName As String = ""
                                    Dim Amount1 As String = ""
                                    Try
                                        LedgerName = item8.SelectSingleNode("LEDGERNAME").InnerText
                                        Amount1 = item8.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try


                                    Dim CategoryAllocationsNodes As XmlNodeList = item8.SelectNodes("CATEGORYALLOCATIONS.LIST")

                                    Dim value1 As Integer = 0
                                    For Each CategoryAllocationsobjbranchNode As XmlNode In CategoryAllocationsNodes

                                        Dim Category As String = ""
                                        Try
                                            Category = CategoryAllocationsobjbranchNode.SelectSingleNode("CATEGORY").InnerText
                                        Catch ex As Exception

                                        End Try

                                        Dim CostCenterAllocationsNodes As XmlNodeList = CategoryAllocationsobjbranchNode.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                        For Each CostCenterAllocationsobjbranchNode As XmlNode In CostCenterAllocationsNodes

                                            Dim CCName As String = ""
                                            Dim CCamount As String = ""
                                            If value1 = 0 Then
                                                Try
                                                    CCName = CostCenterAllocationsobjbranchNode.SelectSingleNode("NAME").InnerText
                                                    CCamount = CostCenterAllocationsobjbranchNode.SelectSingleNode("AMOUNT").InnerText
                                                Catch ex As Exception

                                                End Try

                                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(1).Value = LedgerName
                                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(4).Value = Category
                                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(5).Value = CCName
                                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(6).Value = CCamount
                                            Else
                                                DGV_Display1.Rows.Add()

                                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(0).Value = changedDate1
                                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(2).Value = VoucherType
                                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(3).Value = VoucherNo

                                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(9).Value = PartyName


                                                Try
                                                    CCName = CostCenterAllocationsobjbranchNode.SelectSingleNode("NAME").InnerText
                                                    CCamount = CostCenterAllocationsobjbranchNode.SelectSingleNode("AMOUNT").InnerText
                                                Catch ex As Exception

                                                End Try

                                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(1).Value = LedgerName
                                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(4).Value = Category
                                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(5).Value = CCName
                                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(6).Value = CCamount
                                            End If

                                            value1 = value1 + 1
                                        Next
                                    Next
                                Else
                                    DGV_Display1.Rows.Add()


                                    DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(0).Value = changedDate1
                                    DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(2).Value = VoucherType
                                    DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(3).Value = VoucherNo

                                    DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(9).Value = PartyName


                                    Dim LedgerName As String = ""
                                    Dim Amount1 As String = ""
                                    Try
                                        LedgerName = item8.SelectSingleNode("LEDGERNAME").InnerText
                                        Amount1 = item8.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try


                                    Dim CategoryAllocationsNodes As XmlNodeList = item8.SelectNodes("CATEGORYALLOCATIONS.LIST")

                                    Dim value1 As Integer = 0
                                    For Each CategoryAllocationsobjbranchNode As XmlNode In CategoryAllocationsNodes

                                        Dim Category As String = ""
                                        Try
                                            Category = CategoryAllocationsobjbranchNode.SelectSingleNode("CATEGORY").InnerText
                                        Catch ex As Exception

                                        End Try

                                        Dim CostCenterAllocationsNodes As XmlNodeList = CategoryAllocationsobjbranchNode.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                        For Each CostCenterAllocationsobjbranchNode As XmlNode In CostCenterAllocationsNodes

                                            Dim CCName As String = ""
                                            Dim CCamount As String = ""
                                            If value1 = 0 Then
                                                Try
                                                    CCName = CostCenterAllocationsobjbranchNode.SelectSingleNode("NAME").InnerText
                                                    CCamount = CostCenterAllocationsobjbranchNode.SelectSingleNode("AMOUNT").InnerText
                                                Catch ex As Exception

                                                End Try

                                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(1).Value = LedgerName
                                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(4).Value = Category
                                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(5).Value = CCName
                                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(6).Value = CCamount
                                            Else
                                                DGV_Display1.Rows.Add()


                                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(0).Value = changedDate1
                                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(2).Value = VoucherType
                                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(3).Value = VoucherNo
                                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(9).Value = PartyName


                                                Try
                                                    CCName = CostCenterAllocationsobjbranchNode.SelectSingleNode("NAME").InnerText
                                                    CCamount = CostCenterAllocationsobjbranchNode.SelectSingleNode("AMOUNT").InnerText
                                                Catch ex As Exception

                                                End Try

                                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(1).Value = LedgerName
                                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(4).Value = Category
                                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(5).Value = CCName
                                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(6).Value = CCamount
                                            End If

                                            value1 = value1 + 1
                                        Next
                                    Next
                                End If
                                ' Keeps counting, so the inventory pass below tests the combined
                                ' total of both ledger passes.
                                value = value + 1
                            Next
                        Catch ex As Exception

                        End Try


                        Try

                            ' The path gathers every ACCOUNTINGALLOCATIONS.LIST under every
                            ' ALLINVENTORYENTRIES.LIST of the voucher, in document order. Each one
                            ' is treated like a ledger entry.
                            Dim nodes2 As XmlNodeList = objbranchNode.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")

                            Dim item9 As XmlNode

                            ' Each matched node is an ACCOUNTINGALLOCATIONS.LIST element. Its
                            ' LEDGERNAME, AMOUNT and CATEGORYALLOCATIONS.LIST children are read
                            ' exactly as for a ledger entry.
                            For Each item9 In nodes2

                                ' value still counts from both ledger passes, so the voucher row
                                ' is filled here only when neither had entries.
                                If value = 0 Then

                                    Dim LedgerName As String = ""
                                    Dim Amount1 As String = ""
                                    Try
                                        LedgerName = item9.SelectSingleNode("LEDGERNAME").InnerText
                                        Amount1 = item9.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try

                                    ' Inventory accounting allocations carry their own
                                    ' CATEGORYALLOCATIONS.LIST, so cost centres booked against
                                    ' stock lines produce rows in the same way as ledger entries.
                                    Dim CategoryAllocationsNodes As XmlNodeList = item9.SelectNodes("CATEGORYALLOCATIONS.LIST")

                                    Dim value1 As Integer = 0
                                    For Each CategoryAllocationsobjbranchNode As XmlNode In CategoryAllocationsNodes

                                        Dim Category As String = ""
                                        Try
                                            Category = CategoryAllocationsobjbranchNode.SelectSingleNode("CATEGORY").InnerText
                                        Catch ex As Exception

                                        End Try

                                        Dim CostCenterAllocationsNodes As XmlNodeList = CategoryAllocationsobjbranchNode.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                        For Each CostCenterAllocationsobjbranchNode As XmlNode In CostCenterAllocationsNodes

                                            Dim CCName As String = ""
                                            Dim CCamount As String = ""
                                            If value1 = 0 Then
                                                Try
                                                    CCName = CostCenterAllocationsobjbranchNode.SelectSingleNode("NAME").InnerText
                                                    CCamount = CostCenterAllocationsobjbranchNode.SelectSingleNode("AMOUNT").InnerText
                                                Catch ex As Exception

                                                End Try

                                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(1).Value = LedgerName
                                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(4).Value = Category
                                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(5).Value = CCName
                                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(6).Value = CCamount
                                            Else
                                                DGV_Display1.Rows.Add()


                                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(0).Value = changedDate1
                                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(2).Value = VoucherType
                                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(3).Value = VoucherNo
                                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(9).Value = PartyName


                                                Try
                                                    CCName = CostCenterAllocationsobjbranchNode.SelectSingleNode("NAME").InnerText
                                                    CCamount = CostCenterAllocationsobjbranchNode.SelectSingleNode("AMOUNT").InnerText
                                                Catch ex As Exception

                                                End Try

                                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(1).Value = LedgerName
                                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(4).Value = Category
                                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(5).Value = CCName
                                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(6).Value = CCamount
                                            End If

                                            value1 = value1 + 1
                                        Next
                                    Next
                                Else
                                    DGV_Display1.Rows.Add()


                                    DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(0).Value = changedDate1
                                    DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(2).Value = VoucherType
                                    DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(3).Value = VoucherNo
                                    DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(9).Value = PartyName


                                    Dim LedgerName As String = ""
                                    Dim Amount1 As String = ""
                                    Try
                                        LedgerName = item9.SelectSingleNode("LEDGERNAME").InnerText
                                        Amount1 = item9.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try

                                    Dim CategoryAllocationsNodes As XmlNodeList = item9.SelectNodes("CATEGORYALLOCATIONS.LIST")

                                    Dim value1 As Integer = 0
                                    For Each CategoryAllocationsobjbranchNode As XmlNode In CategoryAllocationsNodes

                                        Dim Category As String = ""
                                        Try
                                            Category = CategoryAllocationsobjbranchNode.SelectSingleNode("CATEGORY").InnerText
                                        Catch ex As Exception

                                        End Try

                                        Dim CostCenterAllocationsNodes As XmlNodeList = CategoryAllocationsobjbranchNode.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                        For Each CostCenterAllocationsobjbranchNode As XmlNode In CostCenterAllocationsNodes

                                            Dim CCName As String = ""
                                            Dim CCamount As String = ""
                                            If value1 = 0 Then
                                                Try
                                                    CCName = CostCenterAllocationsobjbranchNode.SelectSingleNode("NAME").InnerText
                                                    CCamount = CostCenterAllocationsobjbranchNode.SelectSingleNode("AMOUNT").InnerText
                                                Catch ex As Exception

                                                End Try

                                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(1).Value = LedgerName
                                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(4).Value = Category
                                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(5).Value = CCName
                                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(6).Value = CCamount
                                            Else
                                                DGV_Display1.Rows.Add()


                                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(0).Value = changedDate1
                                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(2).Value = VoucherType
                                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(3).Value = VoucherNo
                                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(9).Value = PartyName


                                                Try
                                                    CCName = CostCenterAllocationsobjbranchNode.SelectSingleNode("NAME").InnerText
                                                    CCamount = CostCenterAllocationsobjbranchNode.SelectSingleNode("AMOUNT").InnerText
                                                Catch ex As Exception

                                                End Try

                                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(1).Value = LedgerName
                                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(4).Value = Category
                                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(5).Value = CCName
                                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(6).Value = CCamount
                                            End If

                                            value1 = value1 + 1
                                        Next
                                    Next
                                End If
                                ' This is the last increment for the voucher. value is local to
                                ' the branch and starts again at 0 for the next voucher.
                                value = value + 1
                            Next

                        Catch ex As Exception

                        End Try
                    ElseIf LCase(VoucherType) = LCase("purchase") Or LCase(VoucherType) = "excise - purchase" Or LCase(VoucherType) = "timber purchase" Or LCase(VoucherType) = "timber sales" Then

                        ' Purchase-type vouchers, including the excise and timber types listed,
                        ' use the same three-source order and continuing count as sales. These
                        ' literals are already lower case, so they compare directly with
                        ' LCase(VoucherType).
                        DGV_Display1.Rows.Add()
                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(0).Value = changedDate1
                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(2).Value = VoucherType
                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(3).Value = VoucherNo

                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(9).Value = PartyName
                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(8).Value = Narration

                        ' As in the sales branch, LEDGERENTRIES.LIST is read first, with value
                        ' starting at 0.
                        Dim nodes As XmlNodeList = objbranchNode.SelectNodes("LEDGERENTRIES.LIST")
                        Dim value As Integer = 0
                        For Each item10 As XmlNode In nodes
                            If value = 0 Then
                                Dim LedgerName As String = ""
                                Dim Amount1 As String = ""
                                Try
                                    LedgerName = item10.SelectSingleNode("LEDGERNAME").InnerText
                                    Amount1 = item10.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try

                                Dim CategoryAllocationsNodes As XmlNodeList = item10.SelectNodes("CATEGORYALLOCATIONS.LIST")

                                Dim value1 As Integer = 0
                                For Each CategoryAllocationsobjbranchNode As XmlNode In CategoryAllocationsNodes

                                    Dim Category As String = ""
                                    Try
                                        Category = CategoryAllocationsobjbranchNode.SelectSingleNode("CATEGORY").InnerText
                                    Catch ex As Exception

                                    End Try

                                    Dim CostCenterAllocationsNodes As XmlNodeList = CategoryAllocationsobjbranchNode.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                    For Each CostCenterAllocationsobjbranchNode As XmlNode In CostCenterAllocationsNodes

                                        Dim CCName As String = ""
                                        Dim CCamount As String = ""
                                        If value1 = 0 Then
                                            Try
                                                CCName = CostCenterAllocationsobjbranchNode.SelectSingleNode("NAME").InnerText
                                                CCamount = CostCenterAllocationsobjbranchNode.SelectSingleNode("AMOUNT").InnerText
                                            Catch ex As Exception

                                            End Try

                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(1).Value = LedgerName
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(4).Value = Category
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(5).Value = CCName
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(6).Value = CCamount
                                        Else
                                            DGV_Display1.Rows.Add()


                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(0).Value = changedDate1
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(2).Value = VoucherType
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(3).Value = VoucherNo

                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(9).Value = PartyName


                                            Try
                                                CCName = CostCenterAllocationsobjbranchNode.SelectSingleNode("NAME").InnerText
                                                CCamount = CostCenterAllocationsobjbranchNode.SelectSingleNode("AMOUNT").InnerText
                                            Catch ex As Exception

                                            End Try

                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(1).Value = LedgerName
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(4).Value = Category
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(5).Value = CCName
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(6).Value = CCamount
                                        End If

                                        value1 = value1 + 1
                                    Next
                                Next
                            Else
                                DGV_Display1.Rows.Add()


                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(0).Value = changedDate1
                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(2).Value = VoucherType
                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(3).Value = VoucherNo

                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(9).Value = PartyName
                                Dim LedgerName As String = ""
                                Dim Amount1 As String = ""
                                Try
                                    LedgerName = item10.SelectSingleNode("LEDGERNAME").InnerText
                                    Amount1 = item10.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try

                                Dim CategoryAllocationsNodes As XmlNodeList = item10.SelectNodes("CATEGORYALLOCATIONS.LIST")

                                Dim value1 As Integer = 0
                                For Each CategoryAllocationsobjbranchNode As XmlNode In CategoryAllocationsNodes

                                    Dim Category As String = ""
                                    Try
                                        Category = CategoryAllocationsobjbranchNode.SelectSingleNode("CATEGORY").InnerText
                                    Catch ex As Exception

                                    End Try

                                    Dim CostCenterAllocationsNodes As XmlNodeList = CategoryAllocationsobjbranchNode.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                    For Each CostCenterAllocationsobjbranchNode As XmlNode In CostCenterAllocationsNodes

                                        Dim CCName As String = ""
                                        Dim CCamount As String = ""
                                        If value1 = 0 Then
                                            Try
                                                CCName = CostCenterAllocationsobjbranchNode.SelectSingleNode("NAME").InnerText
                                                CCamount = CostCenterAllocationsobjbranchNode.SelectSingleNode("AMOUNT").InnerText
                                            Catch ex As Exception

                                            End Try

                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(1).Value = LedgerName
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(4).Value = Category
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(5).Value = CCName
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(6).Value = CCamount
                                        Else
                                            DGV_Display1.Rows.Add()


                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(0).Value = changedDate1
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(2).Value = VoucherType
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(3).Value = VoucherNo

                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(9).Value = PartyName

                                            Try
                                                CCName = CostCenterAllocationsobjbranchNode.SelectSingleNode("NAME").InnerText
                                                CCamount = CostCenterAllocationsobjbranchNode.SelectSingleNode("AMOUNT").InnerText
                                            Catch ex As Exception

                                            End Try

                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(1).Value = LedgerName
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(4).Value = Category
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(5).Value = CCName
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(6).Value = CCamount
                                        End If

                                        value1 = value1 + 1
                                    Next
                                Next
                            End If
                            ' From here on, a purchase-type voucher that had at least one
                            ' LEDGERENTRIES.LIST entry only adds rows. It never writes into the
                            ' voucher row again.
                            value = value + 1
                        Next

                        ' A failure inside this Try skips the rest of ALLLEDGERENTRIES.LIST for
                        ' this voucher, but the inventory pass after it still runs.
                        Try

                            Dim nodes1 As XmlNodeList = objbranchNode.SelectNodes("ALLLEDGERENTRIES.LIST")
                            Dim item11 As XmlNode
                            For Each item11 In nodes1

                                ' Continues the count from LEDGERENTRIES.LIST; see the sales
                                ' branch for the rule.
                                If value = 0 Then
                                    Dim LedgerName As String = ""
                                    Dim Amount1 As String = ""
                                    Try
                                        LedgerName = item11.SelectSingleNode("LEDGERNAME").InnerText
                                        Amount1 = item11.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try


                                    Dim CategoryAllocationsNodes As XmlNodeList = item11.SelectNodes("CATEGORYALLOCATIONS.LIST")

                                    Dim value1 As Integer = 0
                                    For Each CategoryAllocationsobjbranchNode As XmlNode In CategoryAllocationsNodes

                                        Dim Category As String = ""
                                        Try
                                            Category = CategoryAllocationsobjbranchNode.SelectSingleNode("CATEGORY").InnerText
                                        Catch ex As Exception

                                        End Try

                                        Dim CostCenterAllocationsNodes As XmlNodeList = CategoryAllocationsobjbranchNode.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                        For Each CostCenterAllocationsobjbranchNode As XmlNode In CostCenterAllocationsNodes

                                            Dim CCName As String = ""
                                            Dim CCamount As String = ""
                                            If value1 = 0 Then
                                                Try
                                                    CCName = CostCenterAllocationsobjbranchNode.SelectSingleNode("NAME").InnerText
                                                    CCamount = CostCenterAllocationsobjbranchNode.SelectSingleNode("AMOUNT").InnerText
                                                Catch ex As Exception

                                                End Try

                                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(1).Value = LedgerName
                                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(4).Value = Category
                                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(5).Value = CCName
                                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(6).Value = CCamount
                                            Else
                                                DGV_Display1.Rows.Add()


                                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(0).Value = changedDate1
                                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(2).Value = VoucherType
                                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(3).Value = VoucherNo
                                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(9).Value = PartyName


                                                Try
                                                    CCName = CostCenterAllocationsobjbranchNode.SelectSingleNode("NAME").InnerText
                                                    CCamount = CostCenterAllocationsobjbranchNode.SelectSingleNode("AMOUNT").InnerText
                                                Catch ex As Exception

                                                End Try

                                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(1).Value = LedgerName
                                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(4).Value = Category
                                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(5).Value = CCName
                                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(6).Value = CCamount
                                            End If

                                            value1 = value1 + 1
                                        Next
                                    Next
                                Else
                                    DGV_Display1.Rows.Add()


                                    DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(0).Value = changedDate1
                                    DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(2).Value = VoucherType
                                    DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(3).Value = VoucherNo
                                    DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(9).Value = PartyName


                                    Dim LedgerName As String = ""
                                    Dim Amount1 As String = ""
                                    Try
                                        LedgerName = item11.SelectSingleNode("LEDGERNAME").InnerText
                                        Amount1 = item11.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try


                                    Dim CategoryAllocationsNodes As XmlNodeList = item11.SelectNodes("CATEGORYALLOCATIONS.LIST")

                                    Dim value1 As Integer = 0
                                    For Each CategoryAllocationsobjbranchNode As XmlNode In CategoryAllocationsNodes

                                        Dim Category As String = ""
                                        Try
                                            Category = CategoryAllocationsobjbranchNode.SelectSingleNode("CATEGORY").InnerText
                                        Catch ex As Exception

                                        End Try

                                        Dim CostCenterAllocationsNodes As XmlNodeList = CategoryAllocationsobjbranchNode.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                        For Each CostCenterAllocationsobjbranchNode As XmlNode In CostCenterAllocationsNodes

                                            Dim CCName As String = ""
                                            Dim CCamount As String = ""
                                            If value1 = 0 Then
                                                Try
                                                    CCName = CostCenterAllocationsobjbranchNode.SelectSingleNode("NAME").InnerText
                                                    CCamount = CostCenterAllocationsobjbranchNode.SelectSingleNode("AMOUNT").InnerText
                                                Catch ex As Exception

                                                End Try

                                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(1).Value = LedgerName
                                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(4).Value = Category
                                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(5).Value = CCName
                                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(6).Value = CCamount
                                            Else
                                                DGV_Display1.Rows.Add()


                                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(0).Value = changedDate1
                                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(2).Value = VoucherType
                                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(3).Value = VoucherNo
                                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(9).Value = PartyName


                                                Try
                                                    CCName = CostCenterAllocationsobjbranchNode.SelectSingleNode("NAME").InnerText
                                                    CCamount = CostCenterAllocationsobjbranchNode.SelectSingleNode("AMOUNT").InnerText
                                                Catch ex As Exception

                                                End Try

                                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(1).Value = LedgerName
                                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(4).Value = Category
                                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(5).Value = CCName
                                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(6).Value = CCamount
                                            End If

                                            value1 = value1 + 1
                                        Next
                                    Next
                                End If
                                value = value + 1
                            Next
                        Catch ex As Exception

                        End Try


                        ' Unlike the matching pass in the sales branch, this inventory pass has no
                        ' Try of its own. An exception raised here leaves the voucher loop through
                        ' the outer handler, and the sheet ends up as "No Records Found".
                        Dim nodes2 As XmlNodeList = objbranchNode.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")

                        Dim item12 As XmlNode

                        ' Example: a purchase voucher with no ledger entries has one
                        ' ACCOUNTINGALLOCATIONS.LIST whose category holds cost centres A and B.
                        ' value is still 0, so A fills the voucher row and B adds one row.
                        For Each item12 In nodes2

                            If value = 0 Then

                                Dim LedgerName As String = ""
                                Dim Amount1 As String = ""
                                Try
                                    LedgerName = item12.SelectSingleNode("LEDGERNAME").InnerText
                                    Amount1 = item12.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try

                                Dim CategoryAllocationsNodes As XmlNodeList = item12.SelectNodes("CATEGORYALLOCATIONS.LIST")

                                Dim value1 As Integer = 0
                                For Each CategoryAllocationsobjbranchNode As XmlNode In CategoryAllocationsNodes

                                    Dim Category As String = ""
                                    Try
                                        Category = CategoryAllocationsobjbranchNode.SelectSingleNode("CATEGORY").InnerText
                                    Catch ex As Exception

                                    End Try

                                    Dim CostCenterAllocationsNodes As XmlNodeList = CategoryAllocationsobjbranchNode.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                    For Each CostCenterAllocationsobjbranchNode As XmlNode In CostCenterAllocationsNodes

                                        Dim CCName As String = ""
                                        Dim CCamount As String = ""
                                        If value1 = 0 Then
                                            Try
                                                CCName = CostCenterAllocationsobjbranchNode.SelectSingleNode("NAME").InnerText
                                                CCamount = CostCenterAllocationsobjbranchNode.SelectSingleNode("AMOUNT").InnerText
                                            Catch ex As Exception

                                            End Try

                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(1).Value = LedgerName
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(4).Value = Category
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(5).Value = CCName
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(6).Value = CCamount
                                        Else
                                            DGV_Display1.Rows.Add()


                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(0).Value = changedDate1
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(2).Value = VoucherType
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(3).Value = VoucherNo
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(9).Value = PartyName


                                            Try
                                                CCName = CostCenterAllocationsobjbranchNode.SelectSingleNode("NAME").InnerText
                                                CCamount = CostCenterAllocationsobjbranchNode.SelectSingleNode("AMOUNT").InnerText
                                            Catch ex As Exception

                                            End Try

                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(1).Value = LedgerName
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(4).Value = Category
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(5).Value = CCName
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(6).Value = CCamount
                                        End If

                                        value1 = value1 + 1
                                    Next
                                Next
                            Else
                                DGV_Display1.Rows.Add()


                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(0).Value = changedDate1
                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(2).Value = VoucherType
                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(3).Value = VoucherNo
                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(9).Value = PartyName


                                Dim LedgerName As String = ""
                                Dim Amount1 As String = ""
                                Try
                                    LedgerName = item12.SelectSingleNode("LEDGERNAME").InnerText
                                    Amount1 = item12.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try

                                Dim CategoryAllocationsNodes As XmlNodeList = item12.SelectNodes("CATEGORYALLOCATIONS.LIST")

                                Dim value1 As Integer = 0
                                For Each CategoryAllocationsobjbranchNode As XmlNode In CategoryAllocationsNodes

                                    Dim Category As String = ""
                                    Try
                                        Category = CategoryAllocationsobjbranchNode.SelectSingleNode("CATEGORY").InnerText
                                    Catch ex As Exception

                                    End Try

                                    Dim CostCenterAllocationsNodes As XmlNodeList = CategoryAllocationsobjbranchNode.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                    For Each CostCenterAllocationsobjbranchNode As XmlNode In CostCenterAllocationsNodes

                                        Dim CCName As String = ""
                                        Dim CCamount As String = ""
                                        If value1 = 0 Then
                                            Try
                                                CCName = CostCenterAllocationsobjbranchNode.SelectSingleNode("NAME").InnerText
                                                CCamount = CostCenterAllocationsobjbranchNode.SelectSingleNode("AMOUNT").InnerText
                                            Catch ex As Exception

                                            End Try

                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(1).Value = LedgerName
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(4).Value = Category
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(5).Value = CCName
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(6).Value = CCamount
                                        Else
                                            DGV_Display1.Rows.Add()


                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(0).Value = changedDate1
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(2).Value = VoucherType
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(3).Value = VoucherNo
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(9).Value = PartyName


                                            Try
                                                CCName = CostCenterAllocationsobjbranchNode.SelectSingleNode("NAME").InnerText
                                                CCamount = CostCenterAllocationsobjbranchNode.SelectSingleNode("AMOUNT").InnerText
                                            Catch ex As Exception

                                            End Try

                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(1).Value = LedgerName
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(4).Value = Category
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(5).Value = CCName
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(6).Value = CCamount
                                        End If

                                        value1 = value1 + 1
                                    Next
                                Next
                            End If
                            value = value + 1
                        Next

                    ElseIf LCase(VoucherType) = "attendance" Or LCase(VoucherType) = LCase("Mfg Journal") Or LCase(VoucherType) = "memorandum" Or LCase(VoucherType) = LCase("Delivery note") Or LCase(VoucherType) = LCase("Receipt Note") Or LCase(VoucherType) = LCase("Stock Journal") Or LCase(VoucherType) = LCase("Rejections in") Or LCase(VoucherType) = LCase("Rejections out") Or LCase(VoucherType) = LCase("Cancelled") Or LCase(VoucherType) = LCase("Physical Stock") Then
                    Else
                        ' Types in the ElseIf list just above produce no rows at all. Every other
                        ' type lands here, including an empty type when VOUCHERTYPENAME was
                        ' missing.
                        DGV_Display1.Rows.Add()
                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(0).Value = changedDate1
                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(2).Value = VoucherType
                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(3).Value = VoucherNo
                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(9).Value = PartyName
                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(8).Value = Narration

                        ' Generic branch order: ALLLEDGERENTRIES.LIST first, then
                        ' LEDGERENTRIES.LIST, then the inventory accounting allocations.
                        Dim nodes As XmlNodeList = objbranchNode.SelectNodes("ALLLEDGERENTRIES.LIST")
                        Dim value As Integer = 0
                        ' In this branch value starts at 0 and counts only the
                        ' ALLLEDGERENTRIES.LIST entries until it is reset after this loop.
                        For Each innerobjbranchNode As XmlNode In nodes
                            If value = 0 Then
                                Dim LedgerName As String = ""
                                Dim Amount1 As String = ""
                                Try
                                    LedgerName = innerobjbranchNode.SelectSingleNode("LEDGERNAME").InnerText
                                    Amount1 = innerobjbranchNode.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try


                                Dim CategoryAllocationsNodes As XmlNodeList = innerobjbranchNode.SelectNodes("CATEGORYALLOCATIONS.LIST")

                                Dim value1 As Integer = 0
                                For Each CategoryAllocationsobjbranchNode As XmlNode In CategoryAllocationsNodes

                                    Dim Category As String = ""
                                    Try
                                        Category = CategoryAllocationsobjbranchNode.SelectSingleNode("CATEGORY").InnerText
                                    Catch ex As Exception

                                    End Try

                                    Dim CostCenterAllocationsNodes As XmlNodeList = CategoryAllocationsobjbranchNode.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                    For Each CostCenterAllocationsobjbranchNode As XmlNode In CostCenterAllocationsNodes

                                        Dim CCName As String = ""
                                        Dim CCamount As String = ""
                                        If value1 = 0 Then
                                            Try
                                                CCName = CostCenterAllocationsobjbranchNode.SelectSingleNode("NAME").InnerText
                                                CCamount = CostCenterAllocationsobjbranchNode.SelectSingleNode("AMOUNT").InnerText
                                            Catch ex As Exception

                                            End Try

                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(1).Value = LedgerName
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(4).Value = Category
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(5).Value = CCName
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(6).Value = CCamount
                                        Else
                                            DGV_Display1.Rows.Add()


                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(0).Value = changedDate1
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(2).Value = VoucherType
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(3).Value = VoucherNo
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(9).Value = PartyName


                                            Try
                                                CCName = CostCenterAllocationsobjbranchNode.SelectSingleNode("NAME").InnerText
                                                CCamount = CostCenterAllocationsobjbranchNode.SelectSingleNode("AMOUNT").InnerText
                                            Catch ex As Exception

                                            End Try

                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(1).Value = LedgerName
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(4).Value = Category
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(5).Value = CCName
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(6).Value = CCamount
                                        End If

                                        value1 = value1 + 1
                                    Next
                                Next
                            Else
                                DGV_Display1.Rows.Add()


                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(0).Value = changedDate1
                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(2).Value = VoucherType
                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(3).Value = VoucherNo

                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(9).Value = PartyName
                                Dim LedgerName As String = ""
                                Dim Amount1 As String = ""
                                Try
                                    LedgerName = innerobjbranchNode.SelectSingleNode("LEDGERNAME").InnerText
                                    Amount1 = innerobjbranchNode.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try


                                Dim CategoryAllocationsNodes As XmlNodeList = innerobjbranchNode.SelectNodes("CATEGORYALLOCATIONS.LIST")

                                Dim value1 As Integer = 0
                                For Each CategoryAllocationsobjbranchNode As XmlNode In CategoryAllocationsNodes

                                    Dim Category As String = ""
                                    Try
                                        Category = CategoryAllocationsobjbranchNode.SelectSingleNode("CATEGORY").InnerText
                                    Catch ex As Exception

                                    End Try

                                    Dim CostCenterAllocationsNodes As XmlNodeList = CategoryAllocationsobjbranchNode.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                    For Each CostCenterAllocationsobjbranchNode As XmlNode In CostCenterAllocationsNodes

                                        Dim CCName As String = ""
                                        Dim CCamount As String = ""
                                        If value1 = 0 Then
                                            Try
                                                CCName = CostCenterAllocationsobjbranchNode.SelectSingleNode("NAME").InnerText
                                                CCamount = CostCenterAllocationsobjbranchNode.SelectSingleNode("AMOUNT").InnerText
                                            Catch ex As Exception

                                            End Try

                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(1).Value = LedgerName
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(4).Value = Category
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(5).Value = CCName
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(6).Value = CCamount
                                        Else
                                            DGV_Display1.Rows.Add()


                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(0).Value = changedDate1
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(2).Value = VoucherType
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(3).Value = VoucherNo
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(9).Value = PartyName


                                            Try
                                                CCName = CostCenterAllocationsobjbranchNode.SelectSingleNode("NAME").InnerText
                                                CCamount = CostCenterAllocationsobjbranchNode.SelectSingleNode("AMOUNT").InnerText
                                            Catch ex As Exception

                                            End Try

                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(1).Value = LedgerName
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(4).Value = Category
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(5).Value = CCName
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(6).Value = CCamount
                                        End If

                                        value1 = value1 + 1
                                    Next
                                Next
                            End If
                            value = value + 1
                        Next

                        ' nodes is reused for the second list. The ALLLEDGERENTRIES.LIST result is
                        ' not needed after the loop above.
                        nodes = objbranchNode.SelectNodes("LEDGERENTRIES.LIST")
                        ' value is set back to 0 for LEDGERENTRIES.LIST. The first allocation of
                        ' its first entry therefore writes into whatever row is currently last,
                        ' rather than adding a row. That row is the voucher row only when the
                        ' ALLLEDGERENTRIES.LIST pass added nothing.
                        value = 0
                        Dim item2 As XmlNode

                        For Each item2 In nodes

                            If value = 0 Then

                                Dim LedgerName As String = ""
                                Dim Amount1 As String = ""
                                Try
                                    LedgerName = item2.SelectSingleNode("LEDGERNAME").InnerText
                                    Amount1 = item2.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try

                                Dim CategoryAllocationsNodes As XmlNodeList = item2.SelectNodes("CATEGORYALLOCATIONS.LIST")

                                Dim value1 As Integer = 0
                                For Each CategoryAllocationsobjbranchNode As XmlNode In CategoryAllocationsNodes

                                    Dim Category As String = ""
                                    Try
                                        Category = CategoryAllocationsobjbranchNode.SelectSingleNode("CATEGORY").InnerText
                                    Catch ex As Exception

                                    End Try

                                    Dim CostCenterAllocationsNodes As XmlNodeList = CategoryAllocationsobjbranchNode.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                    For Each CostCenterAllocationsobjbranchNode As XmlNode In CostCenterAllocationsNodes

                                        Dim CCName As String = ""
                                        Dim CCamount As String = ""
                                        If value1 = 0 Then
                                            Try
                                                CCName = CostCenterAllocationsobjbranchNode.SelectSingleNode("NAME").InnerText
                                                CCamount = CostCenterAllocationsobjbranchNode.SelectSingleNode("AMOUNT").InnerText
                                            Catch ex As Exception

                                            End Try

                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(1).Value = LedgerName
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(4).Value = Category
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(5).Value = CCName
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(6).Value = CCamount
                                        Else
                                            DGV_Display1.Rows.Add()


                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(0).Value = changedDate1
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(2).Value = VoucherType
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(3).Value = VoucherNo
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(9).Value = PartyName


                                            Try
                                                CCName = CostCenterAllocationsobjbranchNode.SelectSingleNode("NAME").InnerText
                                                CCamount = CostCenterAllocationsobjbranchNode.SelectSingleNode("AMOUNT").InnerText
                                            Catch ex As Exception

                                            End Try

                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(1).Value = LedgerName
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(4).Value = Category
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(5).Value = CCName
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(6).Value = CCamount
                                        End If

                                        value1 = value1 + 1
                                    Next
                                Next
                            Else
                                DGV_Display1.Rows.Add()


                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(0).Value = changedDate1
                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(2).Value = VoucherType
                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(3).Value = VoucherNo
                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(9).Value = PartyName


                                Dim LedgerName As String = ""
                                Dim Amount1 As String = ""
                                Try
                                    LedgerName = item2.SelectSingleNode("LEDGERNAME").InnerText
                                    Amount1 = item2.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try

                                Dim CategoryAllocationsNodes As XmlNodeList = item2.SelectNodes("CATEGORYALLOCATIONS.LIST")

                                Dim value1 As Integer = 0
                                For Each CategoryAllocationsobjbranchNode As XmlNode In CategoryAllocationsNodes

                                    Dim Category As String = ""
                                    Try
                                        Category = CategoryAllocationsobjbranchNode.SelectSingleNode("CATEGORY").InnerText
                                    Catch ex As Exception

                                    End Try

                                    Dim CostCenterAllocationsNodes As XmlNodeList = CategoryAllocationsobjbranchNode.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                    For Each CostCenterAllocationsobjbranchNode As XmlNode In CostCenterAllocationsNodes

                                        Dim CCName As String = ""
                                        Dim CCamount As String = ""
                                        If value1 = 0 Then
                                            Try
                                                CCName = CostCenterAllocationsobjbranchNode.SelectSingleNode("NAME").InnerText
                                                CCamount = CostCenterAllocationsobjbranchNode.SelectSingleNode("AMOUNT").InnerText
                                            Catch ex As Exception

                                            End Try

                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(1).Value = LedgerName
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(4).Value = Category
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(5).Value = CCName
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(6).Value = CCamount
                                        Else
                                            DGV_Display1.Rows.Add()


                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(0).Value = changedDate1
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(2).Value = VoucherType
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(3).Value = VoucherNo
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(9).Value = PartyName


                                            Try
                                                CCName = CostCenterAllocationsobjbranchNode.SelectSingleNode("NAME").InnerText
                                                CCamount = CostCenterAllocationsobjbranchNode.SelectSingleNode("AMOUNT").InnerText
                                            Catch ex As Exception

                                            End Try

                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(1).Value = LedgerName
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(4).Value = Category
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(5).Value = CCName
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(6).Value = CCamount
                                        End If

                                        value1 = value1 + 1
                                    Next
                                Next
                            End If
                            ' value now counts only the LEDGERENTRIES.LIST entries of this
                            ' voucher, and that count is what the inventory pass below tests.
                            value = value + 1
                        Next

                        Dim nodes3 As XmlNodeList = objbranchNode.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                        Dim value2 As Integer = 0

                        Dim item3 As XmlNode

                        For Each item3 In nodes3

                            ' The placement test uses value as left by the LEDGERENTRIES.LIST
                            ' pass, not as reset for this source.
                            If value = 0 Then

                                Dim LedgerName As String = ""
                                Dim Amount1 As String = ""
                                Try
                                    LedgerName = item3.SelectSingleNode("LEDGERNAME").InnerText
                                    Amount1 = item3.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try

                                Dim CategoryAllocationsNodes As XmlNodeList = item3.SelectNodes("CATEGORYALLOCATIONS.LIST")

                                Dim value1 As Integer = 0
                                For Each CategoryAllocationsobjbranchNode As XmlNode In CategoryAllocationsNodes

                                    Dim Category As String = ""
                                    Try
                                        Category = CategoryAllocationsobjbranchNode.SelectSingleNode("CATEGORY").InnerText
                                    Catch ex As Exception

                                    End Try

                                    Dim CostCenterAllocationsNodes As XmlNodeList = CategoryAllocationsobjbranchNode.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                    For Each CostCenterAllocationsobjbranchNode As XmlNode In CostCenterAllocationsNodes

                                        Dim CCName As String = ""
                                        Dim CCamount As String = ""
                                        If value1 = 0 Then
                                            Try
                                                CCName = CostCenterAllocationsobjbranchNode.SelectSingleNode("NAME").InnerText
                                                CCamount = CostCenterAllocationsobjbranchNode.SelectSingleNode("AMOUNT").InnerText
                                            Catch ex As Exception

                                            End Try

                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(1).Value = LedgerName
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(4).Value = Category
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(5).Value = CCName
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(6).Value = CCamount
                                        Else
                                            DGV_Display1.Rows.Add()


                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(0).Value = changedDate1
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(2).Value = VoucherType
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(3).Value = VoucherNo
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(9).Value = PartyName


                                            Try
                                                CCName = CostCenterAllocationsobjbranchNode.SelectSingleNode("NAME").InnerText
                                                CCamount = CostCenterAllocationsobjbranchNode.SelectSingleNode("AMOUNT").InnerText
                                            Catch ex As Exception

                                            End Try

                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(1).Value = LedgerName
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(4).Value = Category
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(5).Value = CCName
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(6).Value = CCamount
                                        End If

                                        value1 = value1 + 1
                                    Next
                                Next
                            Else
                                DGV_Display1.Rows.Add()


                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(0).Value = changedDate1
                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(2).Value = VoucherType
                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(3).Value = VoucherNo
                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(9).Value = PartyName


                                Dim LedgerName As String = ""
                                Dim Amount1 As String = ""
                                Try
                                    LedgerName = item3.SelectSingleNode("LEDGERNAME").InnerText
                                    Amount1 = item3.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try

                                Dim CategoryAllocationsNodes As XmlNodeList = item3.SelectNodes("CATEGORYALLOCATIONS.LIST")

                                Dim value1 As Integer = 0
                                For Each CategoryAllocationsobjbranchNode As XmlNode In CategoryAllocationsNodes

                                    Dim Category As String = ""
                                    Try
                                        Category = CategoryAllocationsobjbranchNode.SelectSingleNode("CATEGORY").InnerText
                                    Catch ex As Exception

                                    End Try

                                    Dim CostCenterAllocationsNodes As XmlNodeList = CategoryAllocationsobjbranchNode.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                    For Each CostCenterAllocationsobjbranchNode As XmlNode In CostCenterAllocationsNodes

                                        Dim CCName As String = ""
                                        Dim CCamount As String = ""
                                        If value1 = 0 Then
                                            Try
                                                CCName = CostCenterAllocationsobjbranchNode.SelectSingleNode("NAME").InnerText
                                                CCamount = CostCenterAllocationsobjbranchNode.SelectSingleNode("AMOUNT").InnerText
                                            Catch ex As Exception

                                            End Try

                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(1).Value = LedgerName
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(4).Value = Category
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(5).Value = CCName
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(6).Value = CCamount
                                        Else
                                            DGV_Display1.Rows.Add()


                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(0).Value = changedDate1
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(2).Value = VoucherType
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(3).Value = VoucherNo
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(9).Value = PartyName


                                            Try
                                                CCName = CostCenterAllocationsobjbranchNode.SelectSingleNode("NAME").InnerText
                                                CCamount = CostCenterAllocationsobjbranchNode.SelectSingleNode("AMOUNT").InnerText
                                            Catch ex As Exception

                                            End Try

                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(1).Value = LedgerName
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(4).Value = Category
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(5).Value = CCName
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(6).Value = CCamount
                                        End If

                                        value1 = value1 + 1
                                    Next
                                Next
                            End If
                            value = value + 1
                        Next
                    End If
                Next

            Catch ex As Exception
                EndProgressBar()
                ' Jumps to the empty-sheet path. The debit/credit split, the log entry, the header
                ' and the paste are all skipped. Rows already placed in the grid are not written
                ' to the sheet.
                GoTo StartHere
            End Try
            ' If anything in this Try throws, both loops stop where they are, and the sheet is
            ' still built from the grid as it stands at that moment.
            Try


                ' Each amount in column 6 is reduced to digits and dots, then placed by sign. Text
                ' containing "-" stays in column 6 (sheet column G) and anything else moves to
                ' column 7 (sheet column H). Example: "-1500.00" leaves G = "1500.00" and H = "",
                ' while "2500.00" leaves G = "" and H = "2500.00". Rows never given an allocation
                ' hold Nothing here and are skipped.
                For i As Integer = 0 To DGV_Display1.Rows.Count - 1
                    ' Rows that never received an allocation still hold Nothing in column 6 and
                    ' are left alone here. The loop below removes them.
                    If (DGV_Display1.Rows(i).Cells(6).Value IsNot Nothing) Then
                        Dim seleted_val As String = DGV_Display1.Rows(i).Cells(6).Value

                        ' ProfitRevenue is the working copy that loses every character other than
                        ' digits and dots.
                        Dim ProfitRevenue As String = DGV_Display1.Rows(i).Cells(6).Value

                        ' In Visual Basic "= Nothing" is also true for an empty string. So an
                        ' empty amount skips the stripping, fails the "-" test, and ends up as ""
                        ' in both columns.
                        If Not ProfitRevenue = Nothing Then
                            ' For Each walks the string as it was when the loop began, so
                            ' reassigning ProfitRevenue inside the loop does not disturb it. Each
                            ' Replace removes every occurrence of that character, including the
                            ' minus sign, commas and spaces. Example: "-1,234.50" becomes
                            ' "1234.50".
                            For Each strChar As Char In ProfitRevenue
                                ' The digit and dot cases are empty, so those characters are kept.
                                ' Only Case Else changes the string.
                                Select Case strChar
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
                                    Case "."
                                    Case Else
                                        ' Replace removes every occurrence at once, so when the
                                        ' same character turns up later in the loop, nothing is
                                        ' left to remove. Example: "-2 500.75" loses the minus on
                                        ' the first character and the space on the third, and ends
                                        ' as "2500.75".
                                        ProfitRevenue = ProfitRevenue.Replace(strChar, String.Empty)
                                End Select
                            Next
                        End If
                        ' The sign is tested on seleted_val, the untouched text, because the minus
                        ' sign has already been stripped from ProfitRevenue.
                        If seleted_val.Contains("-") Then
                            DGV_Display1.Rows(i).Cells(6).Value = ProfitRevenue
                            ' The other amount column is set to "" rather than left as Nothing, so
                            ' every row that had an amount holds text in both G and H.
                            DGV_Display1.Rows(i).Cells(7).Value = ""
                        Else
                            DGV_Display1.Rows(i).Cells(6).Value = ""
                            DGV_Display1.Rows(i).Cells(7).Value = ProfitRevenue
                        End If

                    End If
                Next

                ' Walks backwards so RemoveAt does not shift rows that are still to be checked.
                ' Column 1 is assigned only when a cost-centre allocation is written. So this
                ' drops voucher rows whose first entry had no allocation, which takes their
                ' narration with them. It also drops rows added for later entries that had none.
                ' Afterwards every remaining row carries an allocation.
                For i As Integer = DGV_Display1.Rows.Count - 1 To 0 Step -1
                    ' Rows holding DBNull in column 1 are removed as well as rows holding Nothing.
                    ' Or evaluates both tests.
                    If DGV_Display1.Rows(i).Cells(1).Value Is Nothing Or DGV_Display1.Rows(i).Cells(1).Value Is DBNull.Value Then

                        DGV_Display1.Rows.RemoveAt(i)
                    End If
                Next
            Catch ex As Exception

            End Try


            ' Amount columns are right-aligned in the grid. The sheet gets its own alignment after
            ' the paste.
            DGV_Display1.Columns(6).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_Display1.Columns(7).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            ' GFName names this report for the logging and renaming helpers. The log call below
            ' runs only on the normal path, not after a parse failure.
            GFName = "CC_Transaction"

            ' Failures in GetCompanyName are ignored, so the log entry and the sheet are still
            ' produced.
            Try
                GetCompanyName()
            Catch ex As Exception

            End Try

            'Getting Function
            ALgReActualFuncName = "CC_Transaction"

            ' The log fields are copied from the shared values just before TCAAT_AddTo_Table, so
            ' the entry carries this run's request text through ALgReSecFld.
            ALgReFirstFld = gReFirstFld
            ALgReSecFld = gReSecFld
            TCAAT_AddTo_Table(1)


            ' An empty grid falls through to StartHere and gets a sheet without data, which the
            ' check near the end turns into "No Records Found". A grid with rows takes the data
            ' path at StartHere1.
            If DGV_Display1.RowCount = 0 Then

            Else
                GoTo StartHere1
            End If

' Reached either from the parse catch or by falling through when the grid has no rows.
StartHere:
            ' Worksheets.Add with only the After argument places the new sheet right after the
            ' active one and makes it active. Every later ActiveSheet call targets it.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

            ' Both sheet-creating paths pass this same base name to ListOfSheetNames.
            Dim ActiveSht2 As String = "Tally_VchNo_Dup"
            Try
                ' The sheet name comes from ListOfSheetNames given the base name. If renaming
                ' fails, the sheet keeps the name Excel gave it. Only this empty path copies the
                ' name into Validate_ShtName.
                Dim Validate_ShtName2 As String = ListOfSheetNames(ActiveSht2)
                Globals.ThisAddIn.Application.ActiveSheet.Name = Validate_ShtName2
                Validate_ShtName = Validate_ShtName2
            Catch ex As Exception

            End Try
            ' Skips header, paste and layout and goes straight to the finishing steps shared with
            ' the data path.
            GoTo StartHere2

StartHere1:
            ' The data path adds its sheet in the same way, right after the active sheet, and
            ' works on it through ActiveSheet from here on.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim ActiveSht1 As String = "Tally_VchNo_Dup"
            ' If ListOfSheetNames or the rename throws, the sheet keeps Excel's default name and
            ' the header and paste still go ahead.
            Try
                Dim Validate_ShtName1 As String = ListOfSheetNames(ActiveSht1)
                Globals.ThisAddIn.Application.ActiveSheet.Name = Validate_ShtName1


            Catch ex As Exception

            End Try

            Try
                ' Delimiters is called after the new sheet exists and before anything is written
                ' to it. Its failures are ignored.
                Delimiters()
            Catch ex As Exception

            End Try

            ' Header text is written cell by cell because the clipboard copy is set to leave
            ' headers out. The data paste therefore starts at row 2.
            For i As Integer = 0 To DGV_Display1.Columns.Count - 1
                ' Cells is one-based, so grid column i goes to sheet column i + 1: date A, ledger
                ' B, type C, number D, category E, cost centre F, the two amounts G and H,
                ' narration I, party J.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = DGV_Display1.Columns(i).HeaderText.ToString
            Next

            ' xlSheet is typed as Object, so the Range, Select and Paste calls in the With block
            ' are bound at run time.
            Dim xlSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            ' Missing.Value fills the optional second argument of Range in both calls below.
            Dim misValue As Object = System.Reflection.Missing.Value
            With xlSheet
                ' Makes row 1, the header just written, bold before the data is pasted under it.
                .Range("A1", misValue).EntireRow.Font.Bold = True

                ' Data moves through the clipboard. Whatever the user had on the clipboard is
                ' replaced, and it is cleared after the paste.
                DGV_Display1.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                ' SelectAll is needed because GetClipboardContent returns only the selected cells.
                DGV_Display1.SelectAll()
                ' TryCast yields Nothing instead of throwing when the clipboard object's Unicode
                ' text is not a String.
                Dim data As String = TryCast(DGV_Display1.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(data, TextDataFormat.UnicodeText)

                ' The target block has one row per grid row starting at row 2, and as many columns
                ' as the grid has. For example, 120 grid rows fill sheet rows 2 to 121.
                .Range("A2:" & GlobalVariable1.ConvertToLetter(DGV_Display1.ColumnCount) & DGV_Display1.RowCount + 1, misValue).Select()

                ' The pasted text is tab- and line-separated. Excel splits it into cells and rows
                ' starting at the top-left of the selected block, A2.
                .Paste()
                Clipboard.Clear()
            End With

            ' xlSheet is not used after the With block, so it is passed to releaseObject1 here.
            ' All later formatting goes through ActiveSheet instead.
            releaseObject1(xlSheet)

            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            ' This is the first autofit. A second one follows after the header row is styled, and
            ' the 80-width cap below reads the widths from that second pass.
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop

            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

            ' Selecting row 2 before setting FreezePanes freezes only the header row.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            ' Set after the used-range alignment, so row 1 ends up centred. The entire-column
            ' right alignment applied further down then overrides this for the header cells in A,
            ' D, G and H.
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter

            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).entirerow.font.bold = True

            ' This second autofit sets the widths that the cap loop below reads.
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            'Wrap Text to all cells

            For j As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                ' Columns still wider than 80 after autofit are capped at 80 and wrapped, so long
                ' narrations grow in height instead of width.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1).entirecolumn.select()

                ' Selection is the whole column selected just above. ColumnWidth is measured in
                ' Excel's character-width units.
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1).select()

            Next

            ' Each Select in this Try changes what Selection refers to, so every alignment line
            ' must stay directly after its select.
            Try
                ' Date (A), voucher number (D) and both amount columns (G, H) are right-aligned.
                ' This overrides the left alignment set on the used range above.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                ' EntireColumn widens the A2 selection to the whole of column A, header cell
                ' included.
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                ' Widening G2:H2 to entire columns selects both amount columns at once, so one
                ' alignment call covers both.
                Globals.ThisAddIn.Application.ActiveSheet.Range("G2:H2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try
' Both paths meet here. The empty path jumps in, and the data path falls through after its layout
' steps.
StartHere2:


            Try
                ' Runs on both paths; on the empty path it only formats blank columns.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("G:H").EntireColumn.Select()
                ' "Comma" is Excel's built-in number style. It is applied to the whole of columns
                ' G and H, header row included.
                Globals.ThisAddIn.Application.Selection.Style = "Comma"

            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            ' On the data path this stops the bar started before parsing. After a parse failure
            ' the bar was already stopped in the catch, and this call runs again.
            EndProgressBar()
            Try
                ' Removes the per-user file the parse fallback loads from, whether or not the
                ' fallback ran.
                If IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\" & System.Environment.UserName & "\" & "test_Db.XML") Then IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\" & System.Environment.UserName & "\" & "test_Db.XML")

            Catch ex As Exception

            End Try
            Try
                ' The filter starts at A1, so it covers the header row and the pasted block.
                Globals.ThisAddIn.Application.Range("A1").Select()
                ' On a new sheet that has no filter yet, this call switches AutoFilter on for the
                ' block of data around A1.
                Globals.ThisAddIn.Application.Selection.AutoFilter()

            Catch ex As Exception

            End Try

            Try
                ' Both helpers share one Try, so if HormoniseColName throws,
                ' HormoniseWorksheetName is skipped.
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception

            End Try
            Try
                ' A blank row 2 in columns A to E means nothing was pasted. The whole sheet is
                ' then cleared, since A1:XFD1048576 is the full grid, and the placeholder text is
                ' written. Blank cells read back as empty, and this comparison treats that as
                ' equal to Nothing.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    ' Written after the clear, so A1 ends up as the only filled cell on the sheet.
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                End If
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            ' ScreenUpdating and DisplayAlerts are switched back on after the form closes. The
            ' outer catch does the same if anything above throws.
            Me.Close()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        Catch ex As Exception
            EndProgressBar()
            EndProgressBar()
            ' Restores the same two flags as the normal ending, whichever step threw.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
        ' Runs after both the normal ending and the outer catch, so the form is closed on every
        ' path that reaches the end of the method.
        Me.Close()
    End Sub
End Class
