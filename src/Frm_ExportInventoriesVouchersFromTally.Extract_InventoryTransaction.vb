' Fetches vouchers for a list of ledgers from a Tally server through XML requests and writes them
' as an inventory-transaction report on a new Excel worksheet. The single method first validates
' the form's dates and ledger selections. For each name in ListOfLedgers it then escapes the name,
' sends a collection request through Response_TallyRequest, cleans and parses the reply, and
' appends grid rows for each voucher's entries. Optional ODBC data then fills parent and primary
' group, and amounts are reduced to digits. The grid is pasted into the sheet, unticked columns
' are deleted, and logging, sorting and trendline routines run. State passes through form fields,
' not parameters.
Imports System.Data.Odbc
Imports System.Drawing.SystemIcons
Imports System.Web.HttpUtility
Imports Microsoft.Office.Tools.Excel
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Interop
Imports System.Xml
Imports System.Windows.Forms.DataVisualization.Charting
Imports Newtonsoft.Json
Imports System.IO
Imports System.Net.Mail
Imports System.Data.SqlClient
Imports Outlook = Microsoft.Office.Interop.Outlook

Partial Public Class Frm_ExportInventoriesVouchersFromTally
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Runs the whole report in one pass and returns nothing, so every outcome is either a new
    ''' worksheet or a message box. Most steps sit in their own Try with an empty Catch, so a failed
    ''' lookup or formatting step leaves a value empty and carries on. Only the catches around the
    ''' connection request, the per-ledger parse and the method body end the run early, after ending
    ''' the progress bar.
    ''' </summary>
    Private Sub Extract_InventoryTransaction()
        ' Excel alerts and screen redrawing are switched off for the long run of cell writes and
        ' sheet operations below. Each error handler sets ScreenUpdating back to True before
        ' showing its message, and the outer handler also restores DisplayAlerts.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            ' Only the calendar dates are compared, so a start and end on the same day pass even
            ' when the pickers carry different times. This check runs before any progress bar call
            ' and exits without one.
            If Dtp_StartDate1.Value.Date > Dtp_EndDate1.Value.Date Then
                MessageBox.Show("Check the Start and End Period Dates.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            ' And, not AndAlso, evaluates all three radio buttons, and the message appears only
            ' when none of the three selection modes is chosen. EndProgressBar is called before
            ' each of these early exits even though STartProgressBar has not yet run.
            If Rb_Group.Checked = False And Rb_Ledger.Checked = False And Rb_Containing.Checked = False Then
                EndProgressBar()
                MessageBox.Show("Please select at least one ledger", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            ' The checked entries of each list box are appended to GrpSel, LedSel and ConSel. In
            ' this method those lists only decide whether the chosen mode has at least one
            ' selection; the ledgers actually requested are read from ListOfLedgers in the main
            ' loop.
            For i = 0 To Chk_Grpledger.Items.Count - 1
                If Chk_Grpledger.GetItemChecked(i) = True Then
                    GrpSel.Add(Chk_Grpledger.Items(i).ToString)
                End If
            Next

            ' The empty-selection message applies only to the mode whose radio button is checked,
            ' so an empty group list is accepted when ledger or containing mode is chosen. The two
            ' checks that follow apply the same rule to LedSel and ConSel.
            If Rb_Group.Checked = True And GrpSel.Count = 0 Then
                EndProgressBar()
                MessageBox.Show("Please select Ledger name to perform this function", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            Else
            End If


            For i = 0 To Chk_SelectLedger.Items.Count - 1
                If Chk_SelectLedger.GetItemChecked(i) = True Then
                    LedSel.Add(Chk_SelectLedger.Items(i).ToString)
                End If
            Next

            If Rb_Ledger.Checked = True And LedSel.Count = 0 Then
                EndProgressBar()
                MessageBox.Show("Please select Ledger name to perform this function", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            Else
            End If


            For i = 0 To Chk_Containing.Items.Count - 1
                If Chk_Containing.GetItemChecked(i) = True Then
                    ConSel.Add(Chk_Containing.Items(i).ToString)
                End If
            Next

            If Rb_Containing.Checked = True And ConSel.Count = 0 Then
                EndProgressBar()
                MessageBox.Show("Please select Ledger name to perform this function", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            ' Started only after all validations pass; every later exit path calls EndProgressBar
            ' to stop it.
            STartProgressBar()

            Dim XL_ResultStr As String
            XL_ResultStr = Nothing
            ' RequestXML is set to Nothing once, before the loop, not for each ledger. A ledger
            ' for which neither request option below is checked is therefore sent with whatever
            ' RequestXML already holds.
            RequestXML = Nothing

            ' Each ledger name gets one request and one parse. Rows from every ledger accumulate
            ' in DGV_Display1, and nothing here removes a voucher that comes back for more than
            ' one requested ledger.
            For i = 0 To ListOfLedgers.Count - 1
                ' Ledger is a form field, not a local, and is overwritten on each pass. The
                ' escaped value built below is the text that ends up inside CHILDOF.
                Ledger = ListOfLedgers(i).ToString

                ' The ledger name is placed inside the CHILDOF element of the request XML and
                ' wrapped in double quotes. A bare "&" or "<" would make the request unparsable,
                ' and a quote would end the quoted name, so these are escaped or removed; an
                ' apostrophe is legal there and is sent as &apos;. Accented
                ' letters become numeric character references, for example "Â" (code point 194)
                ' becomes "&#194;".
                If Ledger.Contains("&") Then
                    Try
                        ' The ampersand pass has to come first. The later passes insert references
                        ' that begin with "&", and running this replacement after them would turn
                        ' "&apos;" into "&amp;apos;". Example: A & B's becomes A &amp; B's and
                        ' then A &amp; B&apos;s.
                        Ledger = Ledger.Replace("&", "&amp;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("'") Then
                    Try
                        Ledger = Ledger.Replace("'", "&apos;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("""") = True Then
                    Try
                        ' Quotes are dropped rather than escaped, so a ledger whose real name
                        ' contains them is requested under a name without them; Main "Stock" is
                        ' sent as Main Stock.
                        Ledger = Ledger.Replace("""", "")
                    Catch ex As Exception
                    End Try
                End If
                ' The letter passes below are independent of each other. Each one inserts only
                ' ASCII text, so none of them can create a character another pass looks for, and
                ' their order does not change the result. The Contains test before each Replace
                ' only avoids a call that would change nothing.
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
                ' Some letters in this table lie outside the first 256 code points, so their
                ' references use larger decimal values, as &#7824; and &#7825; do here.
                If Ledger.Contains("Ẑ") = True Then
                    Try
                        Ledger = Ledger.Replace("Ẑ", "&#7824;")
                    Catch ex As Exception
                    End Try
                End If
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
                ' Angle brackets are escaped last, after the ampersand pass, so the new &lt; is
                ' not escaped again, while ">" is left as it is. A name such as A<B is sent as
                ' A&lt;B.
                Ledger = Ledger.Replace("<", "&lt;")


                Try
                    ' Gateway mode sends no SVFROMDATE or SVTODATE and leaves the period to the
                    ' server, while custom mode adds the two pickers' dates. In both, the
                    ' collection has type VOUCHERS:LEDGER with CHILDOF set to the quoted ledger
                    ' name. FETCH asks for the fields that are read back from each VOUCHER node
                    ' further down.
                    If Rb_TallyGateway1.Checked = True Then
                        RequestXML = "<ENVELOPE>" & _
    "<HEADER>" & _
         "<VERSION>1</VERSION>" & _
         "<TALLYREQUEST>Export</TALLYREQUEST>" & _
         "<TYPE>Collection</TYPE>" & _
         "<ID>List of All Sales Vouchers</ID>" & _
    "</HEADER>" & _
    "<BODY>" & _
    "<DESC>" & _
    "<STATICVARIABLES>" & _
        "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & _
    "</STATICVARIABLES>" & _
    "<TDL>" & _
      "<TDLMESSAGE>" & _
        "<COLLECTION NAME=""List of All Sales Vouchers"" ISMODIFY=""No"" ISFIXED=""No"" ISINITIALIZE=""No"" ISOPTION=""No"" ISINTERNAL=""No"">" & _
        "<TYPE>VOUCHERS:LEDGER</TYPE>" & _
    "<CHILDOF>""" & Ledger & """</CHILDOF>" & _
        "<FETCH>ADDRESS.LIST,DATE,PARTYNAME,LEDGERENTRIES.LIST,Narration,INVOICEORDERLIST.LIST,BASICPURCHASEORDERNO</FETCH>" & _
        "</COLLECTION>" & _
      "</TDLMESSAGE>" & _
    "</TDL>" & _
  "</DESC>" & _
"</BODY>" & _
"</ENVELOPE>"
                    ElseIf Rb_Custom1.Checked = True Then
                        ' Dates are written day/month/year from the Day, Month and Year integers
                        ' with no zero padding, so day 5 of month 4 gives 5/4/ followed by the
                        ' four-digit year.
                        RequestXML = "<ENVELOPE>" & _
    "<HEADER>" & _
         "<VERSION>1</VERSION>" & _
         "<TALLYREQUEST>Export</TALLYREQUEST>" & _
         "<TYPE>Collection</TYPE>" & _
         "<ID>List of All Sales Vouchers</ID>" & _
    "</HEADER>" & _
    "<BODY>" & _
    "<DESC>" & _
    "<STATICVARIABLES>" & _
        "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & _
        "<SVFROMDATE TYPE=""Date"">" & Dtp_StartDate1.Value.Day & "/" & Dtp_StartDate1.Value.Month & "/" & Dtp_StartDate1.Value.Year & "</SVFROMDATE>" & _
        "<SVTODATE TYPE=""Date"">" & Dtp_EndDate1.Value.Day & "/" & Dtp_EndDate1.Value.Month & "/" & Dtp_EndDate1.Value.Year & "</SVTODATE>" & _
    "</STATICVARIABLES>" & _
    "<TDL>" & _
      "<TDLMESSAGE>" & _
        "<COLLECTION NAME=""List of All Sales Vouchers"" ISMODIFY=""No"" ISFIXED=""No"" ISINITIALIZE=""No"" ISOPTION=""No"" ISINTERNAL=""No"">" & _
        "<TYPE>VOUCHERS:LEDGER</TYPE>" & _
    "<CHILDOF>""" & Ledger & """</CHILDOF>" & _
        "<FETCH>ADDRESS.LIST,DATE,PARTYNAME,LEDGERENTRIES.LIST,Narration,INVOICEORDERLIST.LIST,BASICPURCHASEORDERNO</FETCH>" & _
        "</COLLECTION>" & _
      "</TDLMESSAGE>" & _
    "</TDL>" & _
  "</DESC>" & _
"</BODY>" & _
"</ENVELOPE>"
                    End If

                    Try
                        ' gReSecFld keeps the request text. After the loop it is copied to
                        ' ALgReSecFld for the activity log, so the log records the request for the
                        ' last ledger processed.
                        gReSecFld = RequestXML
                    Catch ex As Exception

                    End Try

                    XL_ResultStr = Nothing
                    ' Response_TallyRequest is called with no argument, so anything it needs from
                    ' this request has to come from fields set just above, such as RequestXML. An
                    ' exception from it reaches the handler below, which stops the whole run, not
                    ' only this ledger.
                    XL_ResultStr = Response_TallyRequest()

                    Try
                        ' Every question mark is removed from the reply text. If the reply is
                        ' Nothing, Replace throws and the empty Catch swallows it. XL_ResultStr
                        ' then stays Nothing, so the ledger is skipped further down.
                        XL_ResultStr = XL_ResultStr.Replace("?", "")
                    Catch ex As Exception

                    End Try

                    Try
                        ' HttpReplace is called again right after this block, and its errors are
                        ' ignored both times.
                        HttpReplace()
                    Catch ex As Exception

                    End Try

                Catch ex As Exception
                    ' Rows already added for earlier ledgers stay in the grid, but because the
                    ' method exits here no worksheet is written for them.
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show("Error in Tally Connection: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try

                Try
                    HttpReplace()
                Catch ex As Exception

                End Try

                ' In Visual Basic a String compared with Nothing also matches "", so an empty
                ' response skips only this ledger, and the remaining ledgers are still requested.
                If XL_ResultStr = Nothing Then
                    Continue For
                End If

                Try
                    Dim cleanedText = XL_ResultStr
                    ' Escaped line breaks and &quot; entities are deleted from the raw text.
                    ' Multi-line narrations therefore arrive as one line, and quoted text loses
                    ' its quotes.
                    Dim lineBreakRegex As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    ' The alternation lists &#13;&#10; before its single parts, so a Windows line
                    ' break is removed as one match. Since every match is replaced with nothing,
                    ' the order does not change the result.
                    Dim output = lineBreakRegex.Replace(cleanedText, "")
                    XL_ResultStr = output
                Catch ex As Exception

                End Try

                Try
                    ' Character code 5 is a control character that XML 1.0 does not allow in a
                    ' document. It is turned into a space before parsing, because left in place it
                    ' would make the Load below fail.
                    XL_ResultStr = XL_ResultStr.Replace(ChrW(5), " ")
                Catch ex As Exception

                End Try

                Try
                    Dim xmlContent As New XmlDocument
                    Try
                        ' The reply is first parsed straight from memory. If that throws,
                        ' GetNewXMLFile is given the same text and the fixed test_Db.XML file
                        ' under pfFolderPath is loaded instead; that file is deleted near the end
                        ' of the method. An error from this second load reaches the Catch at the
                        ' end of this block and ends the run.
                        xmlContent.Load(New StringReader(XL_ResultStr))
                    Catch ex As Exception
                        GetNewXMLFile(XL_ResultStr)
                        xmlContent.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                    End Try

                    ' Only VOUCHER elements at exactly ENVELOPE/BODY/DATA/COLLECTION are read. A
                    ' reply with another layout yields an empty list and adds no rows for this
                    ' ledger.
                    Dim nodes As XmlNodeList = xmlContent.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")
                    For Each node As XmlNode In nodes

                        ' The voucher fields are declared inside the loop, so each voucher starts
                        ' from Nothing and cannot inherit values from the previous one.
                        Dim VouType As String = Nothing
                        Dim VouNumber As String = Nothing
                        Dim VouDate As String = Nothing
                        Dim VouPartyName As String = Nothing
                        Dim VouNar As String = Nothing
                        Dim VouPurNo As String = Nothing
                        Dim VouPurDate As String = Nothing
                        Dim VouSortedPurDate As String = Nothing
                        Dim VouSortedDate As String = Nothing

                        Try
                            ' Each field read below follows the same pattern. When the child
                            ' element is absent, SelectSingleNode returns Nothing, reading
                            ' InnerText throws NullReferenceException, and the empty Catch leaves
                            ' the variable at Nothing.
                            VouType = node.SelectSingleNode("VOUCHERTYPENAME").InnerText
                        Catch ex As Exception
                        End Try

                        Try
                            ' Payroll and Attendance vouchers jump to Skip_inner, so they add no
                            ' rows, yet the per-voucher reset there still runs. The comparison is
                            ' exact and case-sensitive.
                            If VouType = "Payroll" Or VouType = "Attendance" Then
                                GoTo Skip_inner
                            End If
                        Catch ex As Exception
                        End Try

                        Try
                            ' The Substring offsets below treat DATE and BASICORDERDATE as eight
                            ' characters: the year in characters 0-3, the month in 4-5 and the day
                            ' in 6-7.
                            VouDate = node.SelectSingleNode("DATE").InnerText
                        Catch ex As Exception
                        End Try

                        Try
                            VouNumber = node.SelectSingleNode("VOUCHERNUMBER").InnerText
                        Catch ex As Exception
                        End Try

                        Try
                            VouPartyName = node.SelectSingleNode("PARTYNAME").InnerText
                        Catch ex As Exception
                        End Try

                        Try
                            VouNar = node.SelectSingleNode("NARRATION").InnerText
                        Catch ex As Exception
                        End Try


                        Try
                            VouPurNo = node.SelectSingleNode("INVOICEORDERLIST.LIST/BASICPURCHASEORDERNO").InnerText
                        Catch ex As Exception
                        End Try


                        Try
                            VouPurDate = node.SelectSingleNode("INVOICEORDERLIST.LIST/BASICORDERDATE").InnerText
                        Catch ex As Exception
                        End Try

                        Try
                            If VouPurDate IsNot Nothing AndAlso VouPurDate <> "" Then
                                ' CDate only checks that the day/month/year text parses under the
                                ' current culture, and its result is overwritten on the next line.
                                ' The stored value is the day, a space, the name getMonthName
                                ' returns for the month digits, a space and the year. Day digits
                                ' 09 and month digits 03 give "09 " plus getMonthName("03") plus "
                                ' " and the year.
                                VouSortedPurDate = CDate(VouPurDate.Substring(6, 2) & "/" & VouPurDate.Substring(4, 2) & "/" & VouPurDate.Substring(0, 4))
                                VouSortedPurDate = VouPurDate.Substring(6, 2) & " " & getMonthName(VouPurDate.Substring(4, 2)) & " " & VouPurDate.Substring(0, 4)
                            End If
                        Catch ex As Exception
                            ' When CDate rejects the text, this Catch builds the same display
                            ' string, so the culture only affects which path runs. A value shorter
                            ' than eight characters makes Substring throw here too, and that
                            ' exception escapes to the handler that ends the run.
                            VouSortedPurDate = VouPurDate.Substring(6, 2) & " " & getMonthName(VouPurDate.Substring(4, 2)) & " " & VouPurDate.Substring(0, 4)
                        End Try

                        Try
                            If VouDate IsNot Nothing AndAlso VouDate <> "" Then
                                VouSortedDate = CDate(VouDate.Substring(6, 2) & "/" & VouDate.Substring(4, 2) & "/" & VouDate.Substring(0, 4))
                                VouSortedDate = VouDate.Substring(6, 2) & " " & getMonthName(VouDate.Substring(4, 2)) & " " & VouDate.Substring(0, 4)
                            End If
                        Catch ex As Exception
                            VouSortedDate = VouDate.Substring(6, 2) & " " & getMonthName(VouDate.Substring(4, 2)) & " " & VouDate.Substring(0, 4)
                        End Try


                        ' LEDGERENTRIES.LIST children are read first. [LooP] counts entries across
                        ' this list and the two later ones, so only the voucher's very first
                        ' entry, whichever list it comes from, is written into the row added just
                        ' below. Every later entry gets a new row.
                        Dim allledger As XmlNodeList = node.SelectNodes("LEDGERENTRIES.LIST")
                        ' A voucher always gets at least one row, even with no entries. TotRowCnt
                        ' counts this voucher's rows, and Ary_TotRowCnt records 1, 2, 3 and so on.
                        ' The blanking step at Skip_inner uses these numbers to find the rows
                        ' again from the bottom of the grid.
                        DGV_Display1.Rows.Add()
                        TotRowCnt += 1
                        Ary_TotRowCnt.Add(TotRowCnt)
                        ' Column layout used throughout: 0 date, 1 ledger, 2 stock item, 3
                        ' quantity number, 4 quantity unit text, 5 rate, 6 voucher type, 7 voucher
                        ' number, 8 and 9 amounts, 10 ledger again for stock rows, 11 party, 12
                        ' narration, 13 order number, 14 order date. Columns 15 and 16 are filled
                        ' later from the ODBC query.
                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(0).Value = VouSortedDate
                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(6).Value = VouType
                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(7).Value = VouNumber
                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(11).Value = VouPartyName
                        ' Narration is written on the first row of a voucher only. The extra rows
                        ' added for later entries copy the other voucher fields but leave column
                        ' 12 empty.
                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(12).Value = VouNar
                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(13).Value = VouPurNo
                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(14).Value = VouSortedPurDate
                        Dim [LooP] As Integer = 0
                        For Each allLedger1 As XmlNode In allledger
                            If [LooP] = 0 Then
                                Dim LEdger1 As String = ""
                                Dim LedgerAmont As String = ""
                                Try
                                    ' Name and amount share one Try, so when LEDGERNAME is missing
                                    ' the amount is not read either and both stay empty strings.
                                    LEdger1 = allLedger1.SelectSingleNode("LEDGERNAME").InnerText
                                    LedgerAmont = allLedger1.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try
                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(1).Value = LEdger1
                                ' The sign decides the column: amount text containing "-" goes to
                                ' column 8 and anything else to column 9. When the text contains
                                ' "=", only the second piece of the split at "=" is kept, with the
                                ' currency prefix cut off. For example, -1,250.00 becomes 1,250.00
                                ' in column 8, and the comma is removed later by the digit
                                ' cleanup.
                                If LedgerAmont.Contains("-") Then
                                    If LedgerAmont.Contains("=") Then
                                        Dim Amount() As String = LedgerAmont.Split("="c)
                                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(8).Value = Amount(1).Replace("-₹ ", "")
                                    Else
                                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(8).Value = LedgerAmont.Replace("-", "")
                                    End If
                                Else
                                    If LedgerAmont.Contains("=") Then
                                        Dim Amount() As String = LedgerAmont.Split("="c)
                                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(9).Value = Amount(1).Replace(" ₹ ", "")
                                    Else
                                        ' An empty amount falls through to here and leaves column
                                        ' 9 as an empty string.
                                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(9).Value = LedgerAmont
                                    End If
                                End If
                            Else
                                ' Each later entry repeats the voucher's date, type, number, party
                                ' and order details, so every row can be filtered or sorted on its
                                ' own.
                                DGV_Display1.Rows.Add()
                                TotRowCnt += 1
                                Ary_TotRowCnt.Add(TotRowCnt)
                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(0).Value = VouSortedDate
                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(6).Value = VouType
                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(7).Value = VouNumber
                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(11).Value = VouPartyName
                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(13).Value = VouPurNo
                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(14).Value = VouSortedPurDate
                                Dim LEdger1 As String = ""
                                Dim LedgerAmont As String = ""
                                Try
                                    LEdger1 = allLedger1.SelectSingleNode("LEDGERNAME").InnerText
                                    LedgerAmont = allLedger1.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try
                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(1).Value = LEdger1
                                If LedgerAmont.Contains("-") Then
                                    If LedgerAmont.Contains("=") Then
                                        Dim Amount() As String = LedgerAmont.Split("="c)
                                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(8).Value = Amount(1).Replace("-₹ ", "")
                                    Else
                                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(8).Value = LedgerAmont.Replace("-", "")
                                    End If
                                Else
                                    If LedgerAmont.Contains("=") Then
                                        Dim Amount() As String = LedgerAmont.Split("="c)
                                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(9).Value = Amount(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(9).Value = LedgerAmont
                                    End If
                                End If
                            End If
                            [LooP] += 1
                        Next

                        Try
                            ' ALLLEDGERENTRIES.LIST entries are handled like the ledger entries
                            ' above but also carry stock details. [LooP] keeps its count from the
                            ' previous loop, so these entries fill the existing row only when the
                            ' voucher had no LEDGERENTRIES.LIST at all.
                            Dim alllLedger As XmlNodeList = node.SelectNodes("ALLLEDGERENTRIES.LIST")
                            For Each allLedgerEntry As XmlNode In alllLedger
                                If [LooP] = 0 Then
                                    Dim LedgerName As String = ""
                                    Dim LedgerAmont As String = ""
                                    Dim StkItm As String = ""
                                    Dim StkQty As String = ""
                                    Dim StkUnit As String = ""
                                    Dim StkRate As String = ""
                                    Dim StkDesc As String = ""
                                    Try
                                        LedgerName = allLedgerEntry.SelectSingleNode("LEDGERNAME").InnerText
                                        LedgerAmont = allLedgerEntry.SelectSingleNode("AMOUNT").InnerText

                                    Catch ex As Exception
                                    End Try
                                    DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(1).Value = LedgerName
                                    If LedgerAmont.Contains("-") Then
                                        If LedgerAmont.Contains("=") Then
                                            Dim Amount() As String = LedgerAmont.Split("="c)
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(8).Value = Amount(1).Replace("-₹ ", "")
                                        Else
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(8).Value = LedgerAmont.Replace("-", "")
                                        End If
                                    Else
                                        If LedgerAmont.Contains("=") Then
                                            Dim Amount() As String = LedgerAmont.Split("="c)
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(9).Value = Amount(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(9).Value = LedgerAmont
                                        End If
                                    End If
                                    Try
                                        ' SelectSingleNode returns the first
                                        ' INVENTORYALLOCATIONS.LIST match, so only the first stock
                                        ' allocation of a ledger entry is shown. StockItemName is
                                        ' set only when item, quantity and rate are all present,
                                        ' because a missing element throws before the assignment.
                                        ' It is the flag tested at Skip_inner.
                                        StkItm = allLedgerEntry.SelectSingleNode("INVENTORYALLOCATIONS.LIST/STOCKITEMNAME").InnerText
                                        StkQty = allLedgerEntry.SelectSingleNode("INVENTORYALLOCATIONS.LIST/ACTUALQTY").InnerText
                                        StkRate = allLedgerEntry.SelectSingleNode("INVENTORYALLOCATIONS.LIST/RATE").InnerText
                                        StockItemName = StkItm
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        ' A quantity such as "12 Box" gives StkUnit "12" (the first
                                        ' number, with its decimal part) and StkDesc " Box" (every
                                        ' number removed). Any description containing "Box" then
                                        ' becomes exactly "Box". The rate keeps only its first
                                        ' number, for example "250/Box" gives "250".
                                        StkUnit = Regex.Match(StkQty, "\d+(?:\.\d+)?").Value.ToString()
                                        StkDesc = Regex.Replace(StkQty, "(?:[0-9]+\.?[0-9]*|\.[0-9]+)", "")
                                        StkRate = Regex.Match(StkRate, "\d+(?:\.\d+)?").Value.ToString()
                                    Catch ex As Exception
                                    End Try

                                    Try
                                        ' The test is case-sensitive, so "box" or "BOX" is left as
                                        ' it is.
                                        If StkDesc.Contains("Box") Then
                                            StkDesc = "Box"
                                        End If
                                    Catch ex As Exception

                                    End Try
                                    ' For rows that carry stock details, the ledger name goes to
                                    ' column 10 as well as column 1.
                                    DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(10).Value = LedgerName
                                    DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(2).Value = StkItm
                                    DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(3).Value = StkUnit
                                    DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(4).Value = StkDesc
                                    DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(5).Value = StkRate
                                Else
                                    ' Same as the branch above, except that a new row is added and
                                    ' the voucher fields are copied into it first.
                                    DGV_Display1.Rows.Add()

                                    TotRowCnt += 1
                                    Ary_TotRowCnt.Add(TotRowCnt)

                                    DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(0).Value = VouSortedDate
                                    DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(6).Value = VouType
                                    DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(7).Value = VouNumber
                                    DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(11).Value = VouPartyName
                                    DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(13).Value = VouPurNo
                                    DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(14).Value = VouSortedPurDate
                                    Dim LedgerName As String = ""
                                    Dim LedgerAmont As String = ""
                                    Dim StkItm As String = ""
                                    Dim StkQty As String = ""
                                    Dim StkUnit As String = ""
                                    Dim StkRate As String = ""
                                    Dim StkDesc As String = ""
                                    Try
                                        LedgerName = allLedgerEntry.SelectSingleNode("LEDGERNAME").InnerText
                                        LedgerAmont = allLedgerEntry.SelectSingleNode("AMOUNT").InnerText

                                    Catch ex As Exception
                                    End Try

                                    DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(1).Value = LedgerName

                                    If LedgerAmont.Contains("-") Then
                                        If LedgerAmont.Contains("=") Then
                                            Dim Amount() As String = LedgerAmont.Split("="c)
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(8).Value = Amount(1).Replace("-₹ ", "")
                                        Else
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(8).Value = LedgerAmont.Replace("-", "")
                                        End If
                                    Else
                                        If LedgerAmont.Contains("=") Then
                                            Dim Amount() As String = LedgerAmont.Split("="c)
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(9).Value = Amount(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(9).Value = LedgerAmont
                                        End If
                                    End If

                                    Try
                                        StkItm = allLedgerEntry.SelectSingleNode("INVENTORYALLOCATIONS.LIST/STOCKITEMNAME").InnerText
                                        StkQty = allLedgerEntry.SelectSingleNode("INVENTORYALLOCATIONS.LIST/ACTUALQTY").InnerText
                                        StkRate = allLedgerEntry.SelectSingleNode("INVENTORYALLOCATIONS.LIST/RATE").InnerText
                                        StockItemName = StkItm

                                    Catch ex As Exception
                                    End Try
                                    Try
                                        StkUnit = Regex.Match(StkQty, "\d+(?:\.\d+)?").Value.ToString()
                                        StkDesc = Regex.Replace(StkQty, "(?:[0-9]+\.?[0-9]*|\.[0-9]+)", "")
                                        StkRate = Regex.Match(StkRate, "\d+(?:\.\d+)?").Value.ToString()
                                    Catch ex As Exception
                                    End Try

                                    Try
                                        If StkDesc.Contains("Box") Then
                                            StkDesc = "Box"
                                        End If
                                    Catch ex As Exception

                                    End Try

                                    DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(10).Value = LedgerName
                                    DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(2).Value = StkItm
                                    DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(3).Value = StkUnit
                                    DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(4).Value = StkDesc
                                    DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(5).Value = StkRate

                                End If
                                [LooP] += 1
                            Next
                        Catch ex As Exception

                        End Try

                        Try
                            ' Each accounting allocation takes the item, quantity and rate of the
                            ' inventory entry that holds it: the inner loop passes over the other
                            ' entries, and Exit For stops it after reading that one.
                            Dim allLedgerI As XmlNodeList = node.SelectNodes("ALLINVENTORYENTRIES.LIST")
                            ' allAccAll lists every ACCOUNTINGALLOCATIONS.LIST under any inventory
                            ' entry of the voucher, in document order. Each one becomes a row
                            ' showing the item details of its own inventory entry.
                            Dim allAccAll As XmlNodeList = node.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                            Dim cnt As Integer = 0
                            Dim Item As String = ""
                            Dim Qty As String = ""
                            Dim Unt As String = ""
                            Dim Rt As String = ""
                            Dim Dep As String = ""
                            For Each allLedger1 As XmlNode In allAccAll
                                cnt = cnt + 1
                                Dim NoofCount As Integer = 0
                                Dim TotCtn As Integer = allLedgerI.Count - 1
                                ' NoofCount stays 0, so the search always starts at the first
                                ' inventory entry, and IsNot compares node references, not
                                ' content. Item, Qty, Rt and Dep are declared outside the loop and
                                ' are cleared only when the parent entry is reached.
                                For Indexx As Integer = NoofCount To TotCtn
                                    If allLedgerI(Indexx) IsNot allLedger1.ParentNode Then Continue For
                                    Item = ""
                                    Qty = ""
                                    Rt = ""
                                    Dep = ""
                                    Try
                                        ' As in the loop above, StockItemName is set only when all
                                        ' three child elements exist.
                                        Item = allLedgerI(Indexx).SelectSingleNode("STOCKITEMNAME").InnerText
                                        Qty = allLedgerI(Indexx).SelectSingleNode("ACTUALQTY").InnerText
                                        Rt = allLedgerI(Indexx).SelectSingleNode("RATE").InnerText
                                        StockItemName = Item
                                    Catch ex As Exception
                                    End Try

                                    Try
                                        Unt = Regex.Match(Qty, "\d+(?:\.\d+)?").Value.ToString()
                                        Dep = Regex.Replace(Qty, "(?:[0-9]+\.?[0-9]*|\.[0-9]+)", "")
                                        Rt = Regex.Match(Rt, "\d+(?:\.\d+)?").Value.ToString()
                                    Catch ex As Exception
                                    End Try

                                    Try
                                        If Dep.Contains("Box") Then
                                            Dep = "Box"
                                        End If
                                    Catch ex As Exception

                                    End Try
                                    Exit For
                                Next

                                ' [LooP] is 0 here only when neither ledger list of the voucher
                                ' had any entry, so the first accounting allocation fills the row
                                ' added at the start of the voucher.
                                If [LooP] = 0 Then
                                    Dim LedgerName As String = ""
                                    Dim LedgerAmont As String = ""
                                    Try
                                        LedgerName = allLedger1.SelectSingleNode("LEDGERNAME").InnerText
                                        LedgerAmont = allLedger1.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(1).Value = LedgerName
                                    DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(10).Value = LedgerName
                                    DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(2).Value = Item
                                    DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(3).Value = Unt
                                    DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(4).Value = Dep
                                    DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(5).Value = Rt
                                    If LedgerAmont.Contains("-") Then
                                        If LedgerAmont.Contains("=") Then
                                            Dim Amount() As String = LedgerAmont.Split("="c)
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(8).Value = Amount(1).Replace("-₹ ", "")
                                        Else
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(8).Value = LedgerAmont.Replace("-", "")
                                        End If
                                    Else
                                        If LedgerAmont.Contains("=") Then
                                            Dim Amount() As String = LedgerAmont.Split("="c)
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(9).Value = Amount(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(9).Value = LedgerAmont
                                        End If
                                    End If
                                Else
                                    ' Later allocations get their own row. Item, quantity, unit
                                    ' and rate come from the inventory entry found above, so two
                                    ' allocations of one inventory entry show the same stock
                                    ' details on two rows.
                                    DGV_Display1.Rows.Add()
                                    TotRowCnt += 1
                                    Ary_TotRowCnt.Add(TotRowCnt)
                                    DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(0).Value = VouSortedDate
                                    DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(6).Value = VouType
                                    DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(7).Value = VouNumber
                                    DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(11).Value = VouPartyName
                                    DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(13).Value = VouPurNo
                                    DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(14).Value = VouSortedPurDate
                                    Dim LEdger1 As String = ""
                                    Dim LedgerAmont As String = ""
                                    Try
                                        LEdger1 = allLedger1.SelectSingleNode("LEDGERNAME").InnerText
                                        LedgerAmont = allLedger1.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(1).Value = LEdger1
                                    DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(10).Value = LEdger1
                                    DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(2).Value = Item
                                    DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(3).Value = Unt
                                    DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(4).Value = Dep
                                    DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(5).Value = Rt
                                    If LedgerAmont.Contains("-") Then
                                        If LedgerAmont.Contains("=") Then
                                            Dim Amount() As String = LedgerAmont.Split("="c)
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(8).Value = Amount(1).Replace("-₹ ", "")
                                        Else
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(8).Value = LedgerAmont.Replace("-", "")
                                        End If
                                    Else
                                        If LedgerAmont.Contains("=") Then
                                            Dim Amount() As String = LedgerAmont.Split("="c)
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(9).Value = Amount(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(9).Value = LedgerAmont
                                        End If
                                    End If
                                End If
                                [LooP] += 1
                            Next
                        Catch ex As Exception
                        End Try
' Reached after every voucher, including the skipped Payroll and Attendance ones.
Skip_inner:
                        Try
                            ' With the inventory-only option on, a voucher for which no stock item
                            ' name was found has all its rows blanked, not removed. Rows are only
                            ' ever appended, so the voucher's rows are the last TotRowCnt rows.
                            ' With 10 rows in the grid and Ary_TotRowCnt holding 1, 2, 3, indexes
                            ' 9, 8 and 7 are cleared. A skipped voucher records no rows, so
                            ' nothing is cleared for it.
                            If Chk_Ext_InventoryTransactions.Checked = True Then
                                If StockItemName = "" Then
                                    For t = 0 To Ary_TotRowCnt.Count - 1
                                        Dim TotalRowCount As Object = Ary_TotRowCnt(t)
                                        DGV_Display1.Rows(DGV_Display1.RowCount - TotalRowCount).Cells(0).Value = ""
                                        DGV_Display1.Rows(DGV_Display1.RowCount - TotalRowCount).Cells(1).Value = ""
                                        DGV_Display1.Rows(DGV_Display1.RowCount - TotalRowCount).Cells(2).Value = ""
                                        DGV_Display1.Rows(DGV_Display1.RowCount - TotalRowCount).Cells(3).Value = ""
                                        DGV_Display1.Rows(DGV_Display1.RowCount - TotalRowCount).Cells(4).Value = ""
                                        DGV_Display1.Rows(DGV_Display1.RowCount - TotalRowCount).Cells(5).Value = ""
                                        DGV_Display1.Rows(DGV_Display1.RowCount - TotalRowCount).Cells(6).Value = ""
                                        DGV_Display1.Rows(DGV_Display1.RowCount - TotalRowCount).Cells(7).Value = ""
                                        DGV_Display1.Rows(DGV_Display1.RowCount - TotalRowCount).Cells(8).Value = ""
                                        DGV_Display1.Rows(DGV_Display1.RowCount - TotalRowCount).Cells(9).Value = ""
                                        DGV_Display1.Rows(DGV_Display1.RowCount - TotalRowCount).Cells(10).Value = ""
                                        DGV_Display1.Rows(DGV_Display1.RowCount - TotalRowCount).Cells(11).Value = ""
                                        DGV_Display1.Rows(DGV_Display1.RowCount - TotalRowCount).Cells(12).Value = ""
                                        DGV_Display1.Rows(DGV_Display1.RowCount - TotalRowCount).Cells(13).Value = ""
                                        DGV_Display1.Rows(DGV_Display1.RowCount - TotalRowCount).Cells(14).Value = ""
                                        DGV_Display1.Rows(DGV_Display1.RowCount - TotalRowCount).Cells(15).Value = ""
                                        ' Writing cell 16 requires the grid to have at least 17
                                        ' columns. Columns 15 and 16 are still empty at this
                                        ' point, since they are filled after the loop.
                                        DGV_Display1.Rows(DGV_Display1.RowCount - TotalRowCount).Cells(16).Value = ""
                                    Next
                                End If
                            End If
                        Catch ex As Exception
                        End Try
                        ' These shared fields are reset after every voucher. Without the reset,
                        ' one voucher's StockItemName would stop the next voucher's rows from
                        ' being blanked, and the row offsets would point at the wrong rows.
                        StockItemName = ""
                        TotRowCnt = 0
                        Ary_TotRowCnt.Clear()
                    Next
                Catch ex As Exception

                    ' Any unhandled error while parsing one ledger's reply ends the whole run;
                    ' screen updating is restored, but no sheet is written.
                    EndProgressBar()
                    MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try

            Next

            ''Set Vouchers PrimaryGroup and Parent BCZ the reports was cound give on single source
            If Chk_Trans_Parent1.Checked = True Or Chk_Trans_PriGrp1.Checked = True Then
                ' The parent and primary group lookup runs once after all ledgers are processed,
                ' and only when one of the two options is ticked. Any failure inside is swallowed,
                ' leaving columns 15 and 16 empty.
                Try
                    Dim connect = New OdbcConnection()
                    Dim ledgerTable = New DataTable()
                    Try
                        ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, which
                        ' selects between two data source names. If neither branch assigns,
                        ' connect stays the empty OdbcConnection created above and Open throws;
                        ' the outer empty Catch absorbs that.
                        If IntPtr.Size = 4 Then connect = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}") Else If IntPtr.Size = 8 Then connect = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    Catch ex As Exception

                    End Try
                    Dim Query As String = ""
                    ' Each result row holds a ledger's name, parent and primary group in columns
                    ' 0, 1 and 2 of the DataTable.
                    Query = "Select $Name,$Parent,$_PrimaryGroup from ListofAllLedgers"
                    connect.Open()
                    Try
                        Dim d_adapter = New OdbcDataAdapter(Query, connect)
                        ' Finally closes the connection whether or not Fill succeeds, and an error
                        ' still propagates to the empty Catch below.
                        d_adapter.Fill(ledgerTable)
                    Finally
                        connect.Close()
                    End Try
                    ' Every ledger row is compared with every grid row, so the work grows as
                    ' ledgers times rows. The match uses grid column 1 only and ignores letter
                    ' case through LCase. A grid row whose name matches no ledger keeps columns 15
                    ' and 16 empty.
                    For Each Y_Rows As DataRow In ledgerTable.Rows
                        For Y_Roww = 0 To DGV_Display1.RowCount - 1
                            If LCase(Y_Rows.Item(0)) = LCase(DGV_Display1.Rows(Y_Roww).Cells(1).Value) Then
                                DGV_Display1.Rows(Y_Roww).Cells(15).Value = Y_Rows.Item(1)
                                DGV_Display1.Rows(Y_Roww).Cells(16).Value = Y_Rows.Item(2)
                            End If
                        Next
                    Next
                Catch ex As Exception
                End Try
            End If

            Try
                ' Amounts are reduced to plain number text. Column 8 loses its minus signs, then
                ' both columns keep only the digits 0-9 and ".". For example, "₹ 1,23,456.75 Dr"
                ' becomes "123456.75". The For Each walks the original string, and each Replace
                ' removes every copy of a character, so repeated separators go in one step.
                For i As Integer = 0 To DGV_Display1.Rows.Count - 1
                    If DGV_Display1.Rows(i).Cells(8).Value IsNot Nothing Then
                        DGV_Display1.Rows(i).Cells(8).Value = DGV_Display1.Rows(i).Cells(8).Value.ToString.Replace("-", "")
                        Dim stringtoParse As String = DGV_Display1.Rows(i).Cells(8).Value
                        ' Comparing with Nothing treats an empty string as Nothing, so an empty
                        ' cell skips the character scan.
                        If stringtoParse <> Nothing Then
                            For Each c As Char In stringtoParse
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
                                        stringtoParse = stringtoParse.Replace(c, String.Empty)
                                End Select
                            Next
                        End If
                        DGV_Display1.Rows(i).Cells(8).Value = stringtoParse
                    End If

                    If DGV_Display1.Rows(i).Cells(9).Value IsNot Nothing Then
                        Dim stringtoParse As String = DGV_Display1.Rows(i).Cells(9).Value
                        If stringtoParse <> Nothing Then
                            For Each c As Char In stringtoParse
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
                                        stringtoParse = stringtoParse.Replace(c, String.Empty)
                                End Select
                            Next
                        End If
                        DGV_Display1.Rows(i).Cells(9).Value = stringtoParse
                    End If

                Next
            Catch ex As Exception

            End Try
            ' The amount columns are right-aligned in the form's grid; the worksheet gets its own
            ' formatting after the paste.
            DGV_Display1.Columns(8).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_Display1.Columns(9).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            If Rb_Details1.Checked = True Then
                GFName = "InvTrans_Extract"
            Else
            End If
            ' GFName ends up as InvTrans_Extract whichever detail option is chosen. It names both
            ' the activity log entry and the sheet-name lookup below.
            GFName = "InvTrans_Extract"

            ' Call ActivityLog
            Try
                Try
                    ' Each workbook lookup has its own Try, since there may be no active workbook
                    ' or sheet. A failed lookup leaves that log field at whatever value it held
                    ' before.
                    GetCompanyName()
                Catch ex As Exception
                End Try
                ALgReActualFuncName = GFName
                ALgReFirstFld = gReFirstFld
                ALgReSecFld = gReSecFld
                Try
                    ActivityLogWrkBkName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
                Catch ex As Exception
                End Try
                Try
                    ActivityLogWrkShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                Catch ex As Exception
                End Try
                Try
                    ActivityLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                Catch ex As Exception
                End Try
                ALgReintFld = "Inventory-Transactions"
                ' The log fields are set first because TCAAT_AddTo_Table is called with only the
                ' number 1 and does not receive them as arguments.
                TCAAT_AddTo_Table(1)
            Catch ex As Exception
            End Try

            ' Both branches insert a new worksheet directly after the active sheet, with the first
            ' Add argument, Before, left out. Each then tries to name it Vch_ plus the name
            ' ListOfSheetNames gives for GFName; if the rename fails, the sheet keeps Excel's
            ' default name. The empty branch writes no headers, and the No Records Found text is
            ' added later.
            If DGV_Display1.RowCount = 0 Then

                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim XL_REPORTNAME As String
                XL_REPORTNAME = GFName
                Try
                    Dim XL_SheetName As String
                    XL_SheetName = ListOfSheetNames(XL_REPORTNAME)

                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Vch_" & XL_SheetName
                Catch ex As Exception
                End Try


            Else
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim XL_REPORTNAME As String
                XL_REPORTNAME = GFName
                Try
                    Dim XL_SheetName As String
                    XL_SheetName = ListOfSheetNames(XL_REPORTNAME)

                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Vch_" & XL_SheetName
                Catch ex As Exception
                End Try

                Try
                    Delimiters()
                Catch ex As Exception
                End Try

                ' Row 1 takes the grid's column headers, so header names tested later, such as
                ' OrderDate and PrimaryGroup, are these HeaderText values.
                For i = 0 To DGV_Display1.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = DGV_Display1.Columns(i).HeaderText.ToString
                Next

                Dim XL_Sheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim misValue As Object = System.Reflection.Missing.Value
                With XL_Sheet
                    .Range("A1", misValue).EntireRow.Font.Bold = True
                    ' The data goes to the sheet through the clipboard. The whole grid is copied
                    ' as tab-separated Unicode text without headers and pasted into a range
                    ' starting at A2. The last row is RowCount + 1 because row 1 holds the
                    ' headers, so 40 grid rows fill rows 2 to 41. Whatever the user had on the
                    ' clipboard is replaced and then cleared.
                    Me.DGV_Display1.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    Me.DGV_Display1.SelectAll()
                    Dim result As String = TryCast(Me.DGV_Display1.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                    Clipboard.SetText(result, TextDataFormat.UnicodeText)
                    .Range("A2" & ":" & ConvertToLetter(DGV_Display1.ColumnCount) & DGV_Display1.RowCount + 1, misValue).select
                    .Paste
                    Clipboard.Clear()
                End With
                ' releaseObject1 receives the local sheet reference used for the paste; later
                ' statements reach the sheet again through ActiveSheet.
                releaseObject1(XL_Sheet)
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select
                ' With row 2 selected, FreezePanes keeps the header row above it in view while
                ' scrolling. FreezeHeaderRow is called again after this branch.
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                Dim Xl_colls As Object

                ' The loop runs over the used range's column count. Any column wider than 80 after
                ' autofit is capped at 80 and set to wrap text, so long narrations and names wrap
                ' instead of stretching the sheet.
                For Xl_colls = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, Xl_colls + 1).entirecolumn.select

                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, Xl_colls + 1).entirecolumn.WrapText = True
                    End If

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, Xl_colls + 1).select

                Next

                Try

                    Globals.ThisAddIn.Application.ActiveSheet.Columns("I:I").EntireColumn.Select
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception
                End Try

                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("J:J").EntireColumn.Select
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception
                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                Try
                    ' Columns A, D, E and F, which hold the date, quantity number, unit text and
                    ' rate, are right-aligned.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 1).select
                Catch ex As Exception

                End Try

            End If

            FreezeHeaderRow()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Select
                Globals.ThisAddIn.Application.ScreenUpdating = False
                ' Only the first 20 header cells are examined. The order columns are found by
                ' header text, not by a fixed position.
                For colNo As Integer = 20 To 1 Step -1
                    With Globals.ThisAddIn.Application.ActiveSheet
                        If .Cells(1, colNo).Value = "OrderDate" Then
                            .Columns(colNo).Select()
                            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                        End If
                        If .Cells(1, colNo).Value = "OrderNo" Then
                            .Columns(colNo).Select()
                            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                        End If
                    End With
                Next
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Select
                Globals.ThisAddIn.Application.ScreenUpdating = False
                ' Columns are checked from right to left because deleting a column shifts every
                ' column to its right one place left. Going backwards keeps the numbers of the
                ' columns still to be checked, all to the left, unchanged. A column is deleted
                ' when its header matches and the matching option is not ticked.
                For colNo As Integer = 20 To 1 Step -1
                    With Globals.ThisAddIn.Application.ActiveSheet

                        If Chk_Trans_PriGrp1.Checked = False Then
                            If .Cells(1, colNo).Value = "PrimaryGroup" Then
                                .Columns(colNo).Select()
                                Globals.ThisAddIn.Application.Selection.Delete()
                            End If
                        End If

                        If Chk_Trans_Parent1.Checked = False Then
                            If .Cells(1, colNo).Value = "Parent" Then
                                .Columns(colNo).Select()
                                Globals.ThisAddIn.Application.Selection.Delete()
                            End If
                        End If

                        If Chk_OrderNo1.Checked = False Then
                            If .Cells(1, colNo).Value = "OrderDate" Then
                                .Columns(colNo).Select()
                                Globals.ThisAddIn.Application.Selection.Delete()
                            End If
                            If .Cells(1, colNo).Value = "OrderNo" Then
                                .Columns(colNo).Select()
                                Globals.ThisAddIn.Application.Selection.Delete()
                            End If
                        End If

                        If Chk_Narration1.Checked = False Then
                            If .Cells(1, colNo).Value = "Narration" Then
                                .Columns(colNo).Select()
                                Globals.ThisAddIn.Application.Selection.Delete()
                            End If
                        End If

                        If Chk_PartyLedgerName1.Checked = False Then
                            If .Cells(1, colNo).Value = "PartyName" Then
                                .Columns(colNo).Select()
                                Globals.ThisAddIn.Application.Selection.Delete()
                            End If
                        End If

                    End With
                Next
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.Cells(1, 1).select

            EndProgressBar()

            Try
                ' Removes the fallback file written when a reply could not be parsed from memory;
                ' when the file does not exist, nothing happens.
                If IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then
                    IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try

            Try
                'Add Filters to the Header row
                Globals.ThisAddIn.Application.Range("A1").Select
                Globals.ThisAddIn.Application.Selection.AutoFilter
            Catch ex As Exception
            End Try

            Try
                ' Both calls share one Try, so a failure in HormoniseColName also skips
                ' HormoniseWorksheetName.
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception
            End Try

            Try
                ' With an empty grid the new sheet has no headers, so this message sits alone in
                ' A1.
                If DGV_Display1.RowCount = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                End If
            Catch ex As Exception

            End Try


            If Chk_Trendlines1.Checked = True Then
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' The workbook is saved before sorting, with alerts still off so that no save
                ' prompt appears.
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                Dim SheetName As String = Nothing
                SheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                Dim rowCount_1 As Integer = 0
                rowCount_1 = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count()
                Dim ChlAry_SpCh As String = ""
                ' UsedRange.Address gives text such as $A$1:$Q$41. Splitting at ":" and taking the
                ' last piece leaves the bottom-right cell reference. That piece goes through
                ' REMOVEALPHA and is then joined with rowCount_1 to form the end of the sort
                ' range.
                ChlAry_SpCh = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address
                Dim columnr() As String = ChlAry_SpCh.Split(":"c)
                Dim columnr_Range As String = ""
                columnr_Range = columnr(columnr.Length - 1)
                columnr_Range = REMOVEALPHA(columnr_Range)
                'Sort the Data in ascending Order starting From Range A2:A & row_count.                
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2:" & columnr_Range & rowCount_1 & "").Select
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SheetName & "").Sort.SortFields.Clear()
                    ' Sort keys apply in the order they are added: first the ledger column B, then
                    ' the date column A, both ascending and not case-sensitive. Header is xlNo
                    ' because the range already starts at row 2, below the headers.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SheetName & "").Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("B2:B" & rowCount_1 & ""), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending,
                            DataOption:=Excel.XlSortDataOption.xlSortNormal)
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SheetName & "").Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("A2:A" & rowCount_1 & ""), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending,
                            DataOption:=Excel.XlSortDataOption.xlSortNormal)
                    With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SheetName & "").Sort
                        .SetRange(Globals.ThisAddIn.Application.ActiveSheet.Range("A2:" & columnr_Range & rowCount_1 & ""))
                        .Header = Excel.XlYesNoGuess.xlNo
                        .MatchCase = False
                        .Orientation = Excel.Constants.xlBoth
                        .SortMethod = Excel.XlSortMethod.xlPinYin
                        .Apply()
                    End With
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Catch ex As Exception
                End Try
            End If

            Try
                ' EmpRow, TL_DeleteColumn and TL_BlankColumn share one Try with the trendline
                ' work, so an error in one of them skips everything after it in this block.
                ' TCAAT_TrendlineStatus is set to True even when the trendline option is off.
                EmpRow()
                TL_DeleteColumn()
                TL_BlankColumn()
                TCAAT_TrendlineStatus = "True"
                If Chk_Trendlines1.Checked = True Then

                    Try
                        ' Add_ParentAndPrimaryGroup runs only when either status field holds the
                        ' exact text True.
                        DB_TrendLines()
                        TrendLine_SheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                        'Call an function to Add Groups and SUbtotal in the Excel Report
                        If DB_Trendline_ParentStatus = "True" Or DB_Trendline_PrimaryGroupStatus = "True" Then
                            Add_ParentAndPrimaryGroup()
                        End If
                    Catch ex As Exception
                    End Try

                End If
            Catch ex As Exception
            End Try

            If Chk_Trendlines1.Checked = True Then

            Else
                ' Del_EmpCol runs only for reports without trendlines.
                Del_EmpCol()
            End If

            Try
                Dim Xl_SheetName As String
                ' The sheet is renamed once more, this time with the Ext_Invt_Transactions key,
                ' which differs from the key used when the sheet was created. If this rename
                ' fails, the earlier name stays.
                Xl_SheetName = ListOfSheetNames("Ext_Invt_Transactions")
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Vch_" & Xl_SheetName
            Catch ex As Exception
            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

        Catch ex As Exception
            ' Any error not caught further in ends the run here, with both Excel settings restored
            ' before the message is shown.
            EndProgressBar()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            EndProgressBar()
        End Try
    End Sub
End Class
