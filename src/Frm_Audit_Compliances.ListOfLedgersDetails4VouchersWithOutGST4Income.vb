' Fetches the vouchers of each ledger in Ary_LedgersUnderIncomeVouchers from the accounting server
' as XML and stages them in DGV_DisplayExt, one grid row per ledger entry. It then copies the
' finished grid onto a new worksheet in the active Excel workbook. Any voucher whose ledger
' entries hold a name containing "gst" is taken back out of the grid as soon as it is read, so
' only vouchers without such a ledger reach the sheet. Parent and primary group columns can be
' filled from an ODBC ledger list before the amounts are cleaned and pasted. The grid is the only
' staging area between fetching and writing, so it must be complete before the sheet step starts.
' The expense-side routine reuses the same code by pointing the income ledger list at the expense
' ledgers for the length of one call.
Imports System.Drawing.Printing
Imports System.Xml
Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Imports System.IO
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Interop.Excel
Imports WINCER_PF.processThread
Imports System.Math
Imports System.Data.Odbc
Imports System.Management
Partial Public Class Frm_Audit_Compliances
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Works in three phases that must stay in this order. First, a per-ledger loop requests,
    ''' repairs, parses and stages vouchers into DGV_DisplayExt. Second, an optional ODBC lookup and
    ''' an amount clean-up run over the whole grid. Third, the Excel sheet is built from the grid's
    ''' contents. Parse errors for single ledgers are collected and reported together, while a
    ''' failure to reach the server stops the whole run.
    ''' </summary>
    Private Sub ListOfLedgersDetails4VouchersWithOutGST4Income()
        ' Screen updating stays off for the whole run, so the many Select calls on the sheet
        ' further down do not redraw Excel at each step.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' With alerts off, Excel does not stop the run with its own confirmation prompts during
        ' the sheet steps.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' Clearing rows removes the previous run's data but keeps the grid's columns, so every row
        ' in the grid afterwards comes from this run.
        DGV_DisplayExt.Rows.Clear()
        ' The grid must be unbound before rows are added with Rows.Add, because a data-bound
        ' DataGridView rejects programmatic row additions.
        DGV_DisplayExt.DataSource = Nothing
        Try
            ' The progress bar is started once here and is not restarted inside the loop.
            ' EndProgressBar is called after each ledger's request and at several later points.
            GlobalVariable1.StartProgressBar1()
            Dim ResponseData As String = Nothing
            ' RequestXML is reset once before the loop, not for each ledger.
            GlobalVariable1.RequestXML = Nothing
            ' Failed_Ledgers collects the ledgers whose response could not be turned into
            ' vouchers, so they can be shown in one combined message after the loop.
            Dim Failed_Ledgers As New List(Of String)
            ' Ledger and Tr_Led are not declared here, so they are shared fields and keep the last
            ' ledger's values after the method returns. An empty list goes straight to the sheet
            ' step and gives the "No Records Found" sheet.
            For Each item In Ary_LedgersUnderIncomeVouchers
                ' ToString takes each entry as text. All escaping below works on this copy in
                ' Ledger.
                Ledger = item.ToString
                ' Tr_Led keeps the name as listed, before any escaping is applied to Ledger.
                Tr_Led = Ledger
                ' Each check below runs in turn, so every listed character found is rewritten. The
                ' "&", "<" and ">" escapes are needed because the name is pasted straight into the
                ' XML request body.
                If Ledger.Contains("&") Then
                    ' Each Try guards only its own Replace. If one failed, the name would keep
                    ' that character unescaped and the remaining checks would still run.
                    Try
                        Ledger = Ledger.Replace("&", "&amp;")
                    Catch ex As Exception
                    End Try
                End If
                ' This runs after the "&" escape, because reversing the two would turn the "&"
                ' inside "&lt;" into "&amp;lt;". No Contains test is needed, since Replace returns
                ' the string unchanged when nothing matches.
                Ledger = Ledger.Replace("<", "&lt;").Replace(">", "&gt;")
                If Ledger.Contains("""") Then
                    Try
                        ' Double quotes are dropped, not escaped, because CHILDOF wraps the name
                        ' in double quotes. The request then names a ledger without its quotes.
                        Ledger = Ledger.Replace("""", "")
                    Catch ex As Exception
                    End Try
                End If
                ' The numeric references added here also begin with "&". These replacements must
                ' therefore stay after the "&" escape, or they would be escaped a second time.
                ' Example: "Côte" becomes "C&#244;te".
                If Ledger.Contains("Â") Then
                    Try
                        ' Accented letters are sent as numeric character references. The matching
                        ' branch after the response restores the same letter in place of "?" or
                        ' U+FFFD, so the two lists must stay in step.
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
                    If Rb_TallyGateway.Checked = True Then
                        ' Both options build the same request. The period runs from 1 April of
                        ' gReMinVal to 31 March of gReMaxVal, for example "2022" and "2023" give
                        ' 01/04/2022 to 31/03/2023. If neither option is checked, RequestXML keeps
                        ' the previous ledger's request, or Nothing on the first pass.
                        GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>Vouchers of Party</ID></HEADER><BODY><DESC><STATICVARIABLES><EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=""Date"">""01/04/" + GlobalVariable1.gReMinVal + """</SVFROMDATE><SVTODATE TYPE=""Date"">""31/03/" + GlobalVariable1.gReMaxVal + """</SVTODATE></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No""><TYPE>VOUCHERS:LEDGER</TYPE><CHILDOF>""" + Ledger + """</CHILDOF><FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                    ElseIf Rb_Custom.Checked = True Then
                        GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>Vouchers of Party</ID></HEADER><BODY><DESC><STATICVARIABLES><EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=""Date"">""01/04/" + GlobalVariable1.gReMinVal + """</SVFROMDATE><SVTODATE TYPE=""Date"">""31/03/" + GlobalVariable1.gReMaxVal + """</SVTODATE></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No""><TYPE>VOUCHERS:LEDGER</TYPE><CHILDOF>""" + Ledger + """</CHILDOF><FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                    End If
                    ResponseData = Nothing
                    ' Called with no arguments right after RequestXML is filled in. An exception
                    ' from it lands in the catch below and ends the run, while an empty result is
                    ' handled by the skip after the progress bar.
                    ResponseData = GlobalVariable1.Response_TallyRequest()

                    Try
                        ' The fix-up keys on the escaped form in Ledger. It replaces every "?" and
                        ' U+FFFD in the whole response with that one letter, not only those inside
                        ' the ledger name. When no accented letter was escaped, every "?" in the
                        ' response is removed instead.
                        If Ledger.Contains("&#194;") Then
                            Try
                                ' "?" is replaced first and U+FFFD second, so both forms end as
                                ' the same letter. The two Try blocks are separate, so a failure
                                ' in one does not stop the other.
                                ResponseData = ResponseData.Replace("?", "Â")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseData = ResponseData.Replace("�", "Â")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#264;") Then
                            Try
                                ResponseData = ResponseData.Replace("?", "Ĉ")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseData = ResponseData.Replace("�", "Ĉ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#202;") Then
                            Try
                                ResponseData = ResponseData.Replace("?", "Ê")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseData = ResponseData.Replace("�", "Ê")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#284;") Then
                            Try
                                ResponseData = ResponseData.Replace("?", "Ĝ")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseData = ResponseData.Replace("�", "Ĝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#292;") Then
                            Try
                                ResponseData = ResponseData.Replace("?", "Ĥ")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseData = ResponseData.Replace("�", "Ĥ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#206;") Then
                            Try
                                ResponseData = ResponseData.Replace("?", "Î")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseData = ResponseData.Replace("�", "Î")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#308;") Then
                            Try
                                ResponseData = ResponseData.Replace("?", "Ĵ")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseData = ResponseData.Replace("�", "Ĵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#212;") Then
                            Try
                                ResponseData = ResponseData.Replace("?", "Ô")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseData = ResponseData.Replace("�", "Ô")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#348;") Then
                            Try
                                ResponseData = ResponseData.Replace("?", "Ŝ")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseData = ResponseData.Replace("�", "Ŝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#219;") Then
                            Try
                                ResponseData = ResponseData.Replace("?", "Û")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseData = ResponseData.Replace("�", "Û")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#372;") Then
                            Try
                                ResponseData = ResponseData.Replace("?", "Ŵ")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseData = ResponseData.Replace("�", "Ŵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#374;") Then
                            Try
                                ResponseData = ResponseData.Replace("?", "Ŷ")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseData = ResponseData.Replace("�", "Ŷ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#7824;") Then
                            Try
                                ResponseData = ResponseData.Replace("?", "Ẑ")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseData = ResponseData.Replace("�", "Ẑ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#226;") Then
                            Try
                                ResponseData = ResponseData.Replace("?", "â")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseData = ResponseData.Replace("�", "â")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#265;") Then
                            Try
                                ResponseData = ResponseData.Replace("?", "ĉ")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseData = ResponseData.Replace("�", "ĉ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#234;") Then
                            Try
                                ResponseData = ResponseData.Replace("?", "ê")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseData = ResponseData.Replace("�", "ê")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#285;") Then
                            Try
                                ResponseData = ResponseData.Replace("?", "ĝ")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseData = ResponseData.Replace("�", "ĝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#293;") Then
                            Try
                                ResponseData = ResponseData.Replace("?", "ĥ")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseData = ResponseData.Replace("�", "ĥ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#238;") Then
                            Try
                                ResponseData = ResponseData.Replace("?", "î")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseData = ResponseData.Replace("�", "î")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#309;") Then
                            Try
                                ResponseData = ResponseData.Replace("?", "ĵ")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseData = ResponseData.Replace("�", "ĵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#244;") Then
                            Try
                                ResponseData = ResponseData.Replace("?", "ô")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseData = ResponseData.Replace("�", "ô")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#349;") Then
                            Try
                                ResponseData = ResponseData.Replace("?", "ŝ")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseData = ResponseData.Replace("�", "ŝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#251;") Then
                            Try
                                ResponseData = ResponseData.Replace("?", "û")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseData = ResponseData.Replace("�", "û")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#373;") Then
                            Try
                                ResponseData = ResponseData.Replace("?", "ŵ")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseData = ResponseData.Replace("�", "ŵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#375;") Then
                            Try
                                ResponseData = ResponseData.Replace("?", "ŷ")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseData = ResponseData.Replace("�", "ŷ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#7825;") Then
                            Try
                                ResponseData = ResponseData.Replace("?", "ẑ")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseData = ResponseData.Replace("�", "ẑ")
                            Catch ex As Exception
                            End Try
                        Else
                            ' In this branch U+FFFD characters are kept and only "?" is removed,
                            ' including any "?" that belongs to a name or narration.
                            ResponseData = ResponseData.Replace("?", "")
                        End If

                    Catch ex As Exception

                    End Try
                    Try
                        ' HttpReplace is called with no arguments here and again after this Try
                        ' block, so it runs twice for each ledger whose request succeeded. Any
                        ' error from it is ignored.
                        GlobalVariable1.HttpReplace()
                    Catch ex As Exception

                    End Try
                Catch ex As Exception
                    ' A failure while building or sending the request ends the whole run after the
                    ' message, with no sheet written.
                    GlobalVariable1.EndProgressBar()
                    MessageBox.Show("Error in Tally Connection: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ' Only ScreenUpdating is switched back on before the early return.
                    Globals.ThisAddIn.Application.ScreenUpdating = True

                    ' Exit Sub also skips the sheet step and the EndProgressBar at the very end of
                    ' the method. Ledgers after this one are never fetched, and rows already
                    ' staged stay only in the grid.
                    Exit Sub
                End Try
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try
                ' EndProgressBar is called here for every ledger, right after its request. The
                ' processThread message below then shows which ledger is being parsed.
                GlobalVariable1.EndProgressBar()
                ' The message uses the escaped Ledger, so a ledger named "A & B" is shown as "A
                ' &amp; B".
                WINCER_PF.processThread.Show("Extracting " + Ledger + " Transactions...Please wait...")
                ' An empty response, whether Nothing or "", skips this ledger. Ledgers later in
                ' the list are still fetched.
                If ResponseData = Nothing Then
                    GlobalVariable1.EndProgressBar()
                    ' Continue For moves to the next ledger. A ledger skipped this way is not
                    ' added to Failed_Ledgers, so the error message does not name it.
                    Continue For
                End If
                Try
                    Dim str As String = ResponseData
                    ' Encoded line breaks and &quot; entities are removed before parsing. Quote
                    ' marks inside text values therefore disappear from the output.
                    Dim nonPrintColoursRegex As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&" + "quot;", RegexOptions.Compiled)
                    ' If the regex step throws, ResponseData keeps its unfiltered text and parsing
                    ' still goes ahead.
                    Dim strnum As String = (nonPrintColoursRegex.Replace(str, ""))
                    ResponseData = strnum

                Catch ex As Exception

                End Try
                Try
                    ' Any literal CR/LF pairs left after the entity removal are turned into spaces
                    ' before the text is parsed.
                    ResponseData = ResponseData.Replace(vbCrLf, " ")
                Catch ex As Exception

                End Try

                Try
                    'Try to load response data into XmlDocument.
                    Dim xmlDom As New XmlDocument
                    ' When the raw text does not parse, the fallback loads test_Db.XML from the
                    ' WINCER\T_CAAT folder under pfFolderPath. That file is deleted once the sheet
                    ' is built. If this second load also fails, the catch for this ledger skips
                    ' all of its vouchers.
                    Try
                        ' StringReader lets XmlDocument parse the text in memory. A parse failure
                        ' here is what triggers the file fallback.
                        xmlDom.Load(New StringReader(ResponseData))
                    Catch ex As Exception
                        GetNewXMLFile(ResponseData)
                        ' The path is built from pfFolderPath on each use, so every ledger that
                        ' needs the fallback reads the same test_Db.XML path.
                        xmlDom.Load(GlobalVariable1.pfFolderPath + "\WINCER\T_CAAT" + "\test_Db.XML")
                    End Try

                    ' The XPath is absolute, so vouchers are read only from
                    ' ENVELOPE/BODY/DATA/COLLECTION.
                    Dim nodes As XmlNodeList = xmlDom.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")

                    ' An empty node list, such as for a ledger with no vouchers in the period,
                    ' adds no rows and raises no error.
                    For Each node As XmlNode In nodes
                        ' l counts the grid rows this voucher has added so far, so the GST check
                        ' can remove exactly those rows. It is at least 1, because a row is always
                        ' added before the entries are read.
                        Dim l As Integer = 0
                        ' Vchs holds the lower-cased names from this voucher's two ledger-entry
                        ' lists only. It is rebuilt for each voucher and read once by the GST
                        ' check at the end of the loop body.
                        Dim Vchs As New ArrayList
                        Dim Trns_DT As String = ""
                        Dim Vch_Type As String = ""
                        Dim Vch_No As String = ""
                        Dim date1 As Date = Nothing
                        ' optYN starts as "NO", so a voucher without ISOPTIONAL keeps its number
                        ' without the "(Optional) " prefix.
                        Dim optYN As String = "NO"
                        ' A missing node throws and skips the rest of this block, leaving the
                        ' defaults. For example, a missing VOUCHERNUMBER leaves Vch_No empty and
                        ' the optional prefix off.
                        Try
                            Trns_DT = node.SelectSingleNode("DATE").InnerText
                            ' If VOUCHERTYPENAME is missing, the exception jumps past the
                            ' Attendance test. Such a voucher is kept with an empty type and an
                            ' empty number.
                            Vch_Type = node.SelectSingleNode("VOUCHERTYPENAME").InnerText
                            Try
                                ' Attendance vouchers are skipped before any grid row is added, so
                                ' there is nothing to remove for them.
                                If Vch_Type = "Attendance" Then
                                    ' Continue For here moves on to the next VOUCHER node, because
                                    ' Try blocks are not loops and the innermost For is the
                                    ' voucher loop.
                                    Continue For
                                End If

                            Catch ex As Exception
                            End Try
                            Vch_No = node.SelectSingleNode("VOUCHERNUMBER").InnerText
                            ' Optional vouchers stay in the output, marked by a prefix on the
                            ' voucher number.
                            optYN = node.SelectSingleNode("ISOPTIONAL").InnerText
                            ' LCase on both sides makes "Yes", "YES" and "yes" all count as
                            ' optional. Example: number "12" becomes "(Optional) 12".
                            If LCase(optYN) = LCase("Yes") Then
                                Vch_No = "(Optional) " + Vch_No
                            End If
                        Catch ex As Exception
                        End Try
                        Try
                            ' The conversion runs only when DATE was read as non-empty text. With
                            ' an empty DATE, date1 keeps its default, Trns_DT stays empty and
                            ' column 0 is left blank.
                            If Trns_DT Is Nothing Or Not Trns_DT = "" Then
                                ' DATE arrives as yyyyMMdd. Example: "20230415" becomes date1
                                ' 15/04/2023, and Trns_DT becomes "15 " + getMonthName("04") + "
                                ' 2023".
                                date1 = CDate(Trns_DT.Substring(6, 2) + "/" + Trns_DT.Substring(4, 2) + "/" + Trns_DT.Substring(0, 4))
                                ' This line is reached only when CDate succeeds. The catch below
                                ' builds the same text, so Trns_DT ends up formatted whether or
                                ' not CDate accepts the value.
                                Trns_DT = Trns_DT.Substring(6, 2) + " " + getMonthName(Trns_DT.Substring(4, 2)) + " " + Trns_DT.Substring(0, 4)
                            End If
                        Catch ex As Exception
                            ' This repeats the text conversion for when CDate fails, for example
                            ' under a day/month order the locale does not accept. If DATE is
                            ' shorter than 8 characters, Substring throws here. The per-ledger
                            ' catch then skips the rest of that ledger's vouchers.
                            Trns_DT = Trns_DT.Substring(6, 2) + " " + getMonthName(Trns_DT.Substring(4, 2)) + " " + Trns_DT.Substring(0, 4)
                        End Try


                        Try
                            ' ColumnCount is set before each Rows.Add, so cells 0 to 7 written
                            ' below exist. Errors from the refresh or the count are ignored.
                            DGV_DisplayExt.Refresh()
                            ' The grid holds eight columns: date, ledger, voucher type, voucher
                            ' number, the two amount columns, parent, and primary group.
                            DGV_DisplayExt.ColumnCount = 8
                        Catch ex As Exception
                        End Try

                        ' Every voucher gets this first row before its entries are read. A voucher
                        ' with no entries in any list still shows as one row with date, type and
                        ' number, but no ledger or amounts.
                        DGV_DisplayExt.Rows.Add()
                        l = l + 1
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = Trns_DT
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = Vch_Type
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = Vch_No

                        ' The path is relative to the VOUCHER node, so only its direct
                        ' LEDGERENTRIES.LIST children are read. The same holds for the other lists
                        ' below.
                        Dim Nodes_TrnList_1 As XmlNodeList = node.SelectNodes("LEDGERENTRIES.LIST")
                        Dim c As Integer = 0
                        For Each Node_TrnList_1 As XmlNode In Nodes_TrnList_1
                            ' c is not reset between LEDGERENTRIES.LIST, ALLLEDGERENTRIES.LIST and
                            ' the inventory allocations. Only the very first entry of the voucher,
                            ' from whichever list has one first, fills the row added above. Every
                            ' later entry adds its own row and repeats the date, type and number.
                            If c = 0 Then
                                Dim Trns_Ledname1 As String = ""
                                Dim Trns_Amount1 As String = ""
                                Try
                                    Trns_Ledname1 = Node_TrnList_1.SelectSingleNode("LEDGERNAME").InnerText
                                    ' The name is recorded before AMOUNT is read, so it still
                                    ' counts for the GST check when the AMOUNT node is missing. A
                                    ' missing LEDGERNAME throws first and leaves both the cell and
                                    ' the list without a name.
                                    Vchs.Add(LCase(Trns_Ledname1))
                                    Trns_Amount1 = Node_TrnList_1.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                ' The ledger name goes into column 1 of the voucher's first row
                                ' even when it is empty, so the row keeps its date, type and
                                ' number with a blank ledger.
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = Trns_Ledname1
                                ' A "-" sign puts the amount in column 4 and any other amount in
                                ' column 5. When the text contains "=", only the part after the
                                ' first "=" is kept. Example: "X = -₹ 8000.00" gives " 8000.00".
                                ' The leftover spaces and symbols are stripped in the clean-up
                                ' loop further down.
                                If Trns_Amount1.Contains("-") Then
                                    If Trns_Amount1.Contains("=") Then
                                        Dim AmtneWCr2() As String = Trns_Amount1.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = AmtneWCr2(1).Replace("-₹ ", "")
                                    Else
                                        ' Example without "=": "-2500.00" loses its sign and lands
                                        ' in column 4 as "2500.00".
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Trns_Amount1.Replace("-", "")
                                    End If
                                Else
                                    If Trns_Amount1.Contains("=") Then
                                        Dim AmtneWCr2() As String = Trns_Amount1.Split("=")
                                        ' Replace(" ₹ ", "") removes the symbol only when it has a
                                        ' space on both sides. Otherwise the clean-up loop after
                                        ' the ledger loop strips it.
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = AmtneWCr2(1).Replace(" ₹ ", "")
                                    Else
                                        ' Example: "1500.00" has neither "-" nor "=", so it is
                                        ' copied to column 5 unchanged.
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Trns_Amount1
                                    End If
                                End If
                            Else
                                Try
                                    DGV_DisplayExt.Refresh()
                                    DGV_DisplayExt.ColumnCount = 8
                                Catch ex As Exception
                                End Try

                                ' Each further entry gets its own row, and l rises with it so the
                                ' GST check can count back over this row too.
                                DGV_DisplayExt.Rows.Add()
                                l = l + 1
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = Trns_DT
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = Vch_Type
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = Vch_No

                                Dim Trns_Ledname2 As String = ""
                                Dim Trns_Amount2 As String = ""
                                Try
                                    Trns_Ledname2 = Node_TrnList_1.SelectSingleNode("LEDGERNAME").InnerText
                                    ' Both branches add to Vchs, so names from later entries are
                                    ' checked for "gst" just as the first one is.
                                    Vchs.Add(LCase(Trns_Ledname2))
                                    Trns_Amount2 = Node_TrnList_1.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = Trns_Ledname2
                                If Trns_Amount2.Contains("-") Then
                                    If Trns_Amount2.Contains("=") Then
                                        Dim AmtneWCr2() As String = Trns_Amount2.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = AmtneWCr2(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Trns_Amount2.Replace("-", "")
                                    End If
                                Else
                                    If Trns_Amount2.Contains("=") Then
                                        Dim AmtneWCr2() As String = Trns_Amount2.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = AmtneWCr2(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Trns_Amount2
                                    End If
                                End If
                            End If
                            ' c counts entries read, not rows added. It rises even when LEDGERNAME
                            ' or AMOUNT was missing, so a broken first entry still takes the
                            ' voucher's first row.
                            c = c + 1
                        Next
                        ' An exception in this block stops only the remaining
                        ' ALLLEDGERENTRIES.LIST entries. Rows already added stay in the grid and
                        ' are still counted in l, so the GST check still covers them.
                        Try
                            Dim Nodes_TrnList_Alls As XmlNodeList = node.SelectNodes("ALLLEDGERENTRIES.LIST")
                            For Each Node_TrnList_Alls As XmlNode In Nodes_TrnList_Alls
                                If c = 0 Then
                                    Dim Trns_Ledname1 As String = ""
                                    Dim Trns_Amount1 As String = ""
                                    Try
                                        Trns_Ledname1 = Node_TrnList_Alls.SelectSingleNode("LEDGERNAME").InnerText
                                        ' Names from this list feed the GST check just as those
                                        ' from LEDGERENTRIES.LIST do.
                                        Vchs.Add(LCase(Trns_Ledname1))
                                        Trns_Amount1 = Node_TrnList_Alls.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = Trns_Ledname1
                                    If Trns_Amount1.Contains("-") Then
                                        If Trns_Amount1.Contains("=") Then
                                            Dim AmtneWCr2() As String = Trns_Amount1.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = AmtneWCr2(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Trns_Amount1.Replace("-", "")
                                        End If
                                    Else
                                        If Trns_Amount1.Contains("=") Then
                                            Dim AmtneWCr2() As String = Trns_Amount1.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = AmtneWCr2(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Trns_Amount1
                                        End If
                                    End If
                                Else
                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 8
                                    Catch ex As Exception
                                    End Try

                                    DGV_DisplayExt.Rows.Add()
                                    l = l + 1
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = Trns_DT
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = Vch_Type
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = Vch_No

                                    Dim Trns_Ledname2 As String = ""
                                    Dim Trns_Amount2 As String = ""
                                    Try
                                        Trns_Ledname2 = Node_TrnList_Alls.SelectSingleNode("LEDGERNAME").InnerText
                                        Vchs.Add(LCase(Trns_Ledname2))
                                        Trns_Amount2 = Node_TrnList_Alls.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = Trns_Ledname2
                                    If Trns_Amount2.Contains("-") Then
                                        If Trns_Amount2.Contains("=") Then
                                            Dim AmtneWCr2() As String = Trns_Amount2.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = AmtneWCr2(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Trns_Amount2.Replace("-", "")
                                        End If
                                    Else
                                        If Trns_Amount2.Contains("=") Then
                                            Dim AmtneWCr2() As String = Trns_Amount2.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = AmtneWCr2(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Trns_Amount2
                                        End If
                                    End If
                                End If
                                c = c + 1
                            Next
                        Catch ex As Exception
                        End Try
                        Try
                            ' Ledger names from inventory accounting allocations are not added to
                            ' Vchs. Only the ledger-entry lists decide whether the voucher is
                            ' removed as a GST voucher.
                            Dim Nodes_TrnList_Alls As XmlNodeList = node.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                            For Each Node_TrnList_Alls As XmlNode In Nodes_TrnList_Alls
                                ' c is still 0 here only when neither ledger-entry list had any
                                ' entry, so an allocation can fill the voucher's first row.
                                If c = 0 Then
                                    Dim Trns_Ledname1 As String = ""
                                    Dim Trns_Amount1 As String = ""
                                    Try
                                        Trns_Ledname1 = Node_TrnList_Alls.SelectSingleNode("LEDGERNAME").InnerText
                                        ' Unlike the two lists above, neither branch here adds a
                                        ' name to Vchs.
                                        Trns_Amount1 = Node_TrnList_Alls.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = Trns_Ledname1
                                    If Trns_Amount1.Contains("-") Then
                                        If Trns_Amount1.Contains("=") Then
                                            Dim AmtneWCr2() As String = Trns_Amount1.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = AmtneWCr2(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Trns_Amount1.Replace("-", "")
                                        End If
                                    Else
                                        If Trns_Amount1.Contains("=") Then
                                            Dim AmtneWCr2() As String = Trns_Amount1.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = AmtneWCr2(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Trns_Amount1
                                        End If
                                    End If
                                Else
                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 8
                                    Catch ex As Exception
                                    End Try

                                    DGV_DisplayExt.Rows.Add()
                                    ' These rows are counted in l as well. A voucher found to be a
                                    ' GST voucher through its ledger entries therefore also loses
                                    ' its inventory allocation rows.
                                    l = l + 1
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = Trns_DT
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = Vch_Type
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = Vch_No

                                    Dim Trns_Ledname2 As String = ""
                                    Dim Trns_Amount2 As String = ""
                                    Try
                                        Trns_Ledname2 = Node_TrnList_Alls.SelectSingleNode("LEDGERNAME").InnerText
                                        Trns_Amount2 = Node_TrnList_Alls.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = Trns_Ledname2
                                    If Trns_Amount2.Contains("-") Then
                                        If Trns_Amount2.Contains("=") Then
                                            Dim AmtneWCr2() As String = Trns_Amount2.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = AmtneWCr2(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Trns_Amount2.Replace("-", "")
                                        End If
                                    Else
                                        If Trns_Amount2.Contains("=") Then
                                            Dim AmtneWCr2() As String = Trns_Amount2.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = AmtneWCr2(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Trns_Amount2
                                        End If
                                    End If

                                End If
                                c = c + 1
                            Next
                        Catch ex As Exception
                        End Try
                        Try
                            ' A voucher is dropped when any of its ledger names contains "gst".
                            ' The names were lower-cased when added, so the check ignores case,
                            ' and it matches any name holding those letters. Its rows are always
                            ' the last l rows of the grid, because every row for a voucher is
                            ' appended at the end. Example: a voucher with three entries, one of
                            ' them "Output CGST", added three rows, so l = 3 and all three are
                            ' removed.
                            If Vchs.ToArray.Any(Function(x) x.ToString.Contains("gst")) Then
                                For i = 1 To l
                                    ' Rows.Count - 1 is read again on each pass, so each removal
                                    ' takes the new last row.
                                    DGV_DisplayExt.Rows.RemoveAt(DGV_DisplayExt.Rows.Count - 1)
                                Next i
                            End If
                        Catch ex As Exception
                        End Try
                    Next
                Catch ex As Exception
                    ' This catch sits outside the voucher loop, so rows already staged for earlier
                    ' vouchers of the same ledger stay in the grid. The list records Tr_Led, the
                    ' name as it appears in the ledger list.
                    Failed_Ledgers.Add(Tr_Led)
                End Try
            Next
            ' The message lists each failed ledger on its own line. The run then goes on to build
            ' the sheet from whatever was staged.
            If Failed_Ledgers.Count > 0 Then MessageBox.Show("Error in extracting the transactions of:" & vbCrLf & String.Join(vbCrLf, Failed_Ledgers), "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ' The lookup runs once for the whole grid, and only when at least one of the two
            ' columns is wanted. Otherwise columns 6 and 7 stay empty and are later deleted from
            ' the sheet.
            If Chk_Parent.Checked = True Or Chk_PrimaryGroup.Checked = True Then
                Try
                    Dim Obdc_Con As New Odbc.OdbcConnection
                    Dim dt As New System.Data.DataTable
                    Try
                        ' The DSN follows the process bitness. IntPtr.Size is 4 in a 32-bit
                        ' process and 8 in a 64-bit one, and each needs its own ODBC driver
                        ' registration. Any failure from here on is swallowed, which leaves the
                        ' parent and group columns empty.
                        If IntPtr.Size = 4 Then
                            Obdc_Con = New Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                        ElseIf IntPtr.Size = 8 Then
                            Obdc_Con = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")

                        End If
                    Catch ex As Exception
                    End Try

                    Dim query As String = ""

                    ' The three fields map by position: row(0) is the ledger name, row(1) the
                    ' parent and row(2) the primary group.
                    query = "Select $Name,$Parent,$_PrimaryGroup from ListofAllLedgers"

                    ' Open sits outside the inner Try, so a failure to connect skips the fill and
                    ' the matching and lands in the outer catch.
                    Obdc_Con.Open()

                    Try
                        Dim da As OdbcDataAdapter = New OdbcDataAdapter(query, Obdc_Con)
                        da.Fill(dt)
                    Finally
                        Obdc_Con.Close()
                    End Try

                    ' Every grid row with a matching name gets the values, not just the first. If
                    ' the result held the same name twice, the later row would win.
                    For Each row As DataRow In dt.Rows
                        For rowi As Integer = 0 To DGV_DisplayExt.RowCount - 1
                            ' Ledgers are matched by name, ignoring case, against column 1. Every
                            ' grid row is scanned for every ledger returned, so the time grows
                            ' with both counts.
                            If LCase(row(0)) = LCase(DGV_DisplayExt.Rows(rowi).Cells(1).Value) Then
                                DGV_DisplayExt.Rows(rowi).Cells(6).Value = row(1)
                                DGV_DisplayExt.Rows(rowi).Cells(7).Value = row(2)
                            End If
                        Next
                    Next
                Catch ex As Exception
                End Try
            End If
            Try
                ' Only digits and "." survive in the two amount columns. Example: " 8,000.00"
                ' becomes "8000.00". Removing a character from the string does not disturb the
                ' loop, because For Each walks the original string.
                For row = 0 To DGV_DisplayExt.Rows.Count - 1

                    If DGV_DisplayExt.Rows(row).Cells(4).Value IsNot Nothing Then

                        ' Column 4 has its "-" removed first. The loop below would also drop it as
                        ' a non-digit.
                        DGV_DisplayExt.Rows(row).Cells(4).Value = DGV_DisplayExt.Rows(row).Cells(4).Value.ToString().Replace("-", "")
                        Dim input As String = DGV_DisplayExt.Rows(row).Cells(4).Value

                        ' Comparing a String with Nothing treats "" as equal, so an empty cell
                        ' skips the loop and is written back empty.
                        If input <> Nothing Then
                            For Each c As Char In input
                                Select Case c
                                    Case "0"c To "9"c, "."c : Continue For
                                    ' Replace removes every copy of the character at once, so a
                                    ' later visit to the same character finds nothing left to
                                    ' remove. Example: "₹ 1,200.50" becomes "1200.50".
                                    Case Else : input = input.Replace(c, String.Empty)
                                End Select
                            Next
                        End If

                        DGV_DisplayExt.Rows(row).Cells(4).Value = input
                    End If

                    ' Column 5 gets no separate "-" step. The loop removes it anyway as a
                    ' non-digit.
                    If DGV_DisplayExt.Rows(row).Cells(5).Value IsNot Nothing Then
                        Dim input1 As String = DGV_DisplayExt.Rows(row).Cells(5).Value
                        If input1 <> Nothing Then
                            For Each c1 As Char In input1
                                Select Case c1
                                    Case "0"c To "9"c, "."c : Continue For
                                    Case Else : input1 = input1.Replace(c1, String.Empty)
                                End Select
                            Next
                        End If
                        DGV_DisplayExt.Rows(row).Cells(5).Value = input1
                    End If
                Next
            Catch ex As Exception

            End Try

            ' These alignments affect only the grid display. The sheet gets its own alignment
            ' after the paste.
            DGV_DisplayExt.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_DisplayExt.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            ' An empty result still adds a sheet, holding "No Records Found" in bold in A1.
            If DGV_DisplayExt.RowCount = 0 Then
                GlobalVariable1.EndProgressBar()
                ' Worksheets.Add with only the After argument puts the new sheet after the active
                ' one and makes it active. The lines that follow rely on that through ActiveSheet.
                Dim MySheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim MySheet_NML As String = GlobalVariable1.GFName
                ' Excel rejects sheet names longer than 31 characters or already in use. In that
                ' case the catch leaves Excel's default name.
                Try
                    ' SheetFileName is a shared field set from whatever ListOfSheetNames returns
                    ' for GFName. The sheet name is then "Vch_" followed by it.
                    SheetFileName = GlobalVariable1.ListOfSheetNames(MySheet_NML)
                    Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" + SheetFileName
                Catch
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.Font.Bold = True
                Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
                ' Leaving here also skips the removal of test_Db.XML and the final EndProgressBar
                ' further down. The progress bar was already ended above.
                Exit Sub
            End If
            Tr_Bal = "No"
            ' object1 refers to the new sheet. The steps below reach it only through ActiveSheet,
            ' which is the same sheet right after Add.
            Dim object1 As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim MySheet_NML1 As String = GlobalVariable1.GFName
            Try
                SheetFileName = GlobalVariable1.ListOfSheetNames(MySheet_NML1)
                Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" + SheetFileName
            Catch
            End Try

            Try
                ' Called just before the paste. An error from it is ignored and the paste goes
                ' ahead.
                GlobalVariable1.Delimiters()
            Catch ex As Exception
            End Try
            ' Row 1 takes the grid's header texts in column order, so sheet columns A to H match
            ' grid cells 0 to 7.
            For l = 0 To DGV_DisplayExt.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, l + 1) = DGV_DisplayExt.Columns(l).HeaderText.ToString()
            Next l

            ' Row 1 is made bold here and again after the alignment steps below.
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").EntireRow.Font.Bold = True

            Dim oResizeRange As Excel.Range = Nothing

            ' The rows reach the sheet through the clipboard as tab-separated Unicode text,
            ' without headers, because row 1 was already written. This replaces whatever the user
            ' had on the clipboard. SelectAll is required because GetClipboardContent copies only
            ' the selected cells.
            DGV_DisplayExt.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            DGV_DisplayExt.SelectAll()
            Dim dataObj As System.Windows.Forms.DataObject = DGV_DisplayExt.GetClipboardContent()
            If (Not (dataObj) Is Nothing) Then
                Dim CurData As String
                ' TryCast gives Nothing instead of an exception when the copied data has no
                ' Unicode text.
                CurData = TryCast(dataObj.GetData(System.Windows.Forms.DataFormats.UnicodeText), String)
                System.Windows.Forms.Clipboard.SetText(CurData, System.Windows.Forms.TextDataFormat.UnicodeText)
            End If

            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
            ' Pasting at A2 spreads the tab-separated text across columns starting at A. Each grid
            ' row fills one sheet row below the headers.
            Globals.ThisAddIn.Application.ActiveSheet.Paste()
            oResizeRange = Nothing
            ' The later steps keep working through ActiveSheet after object1 is passed to
            ' releaseObject1.
            releaseObject1(object1)

            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            ' These two lines set the whole used range first. The header-row and column-by-column
            ' alignments below run later and take precedence for the cells they cover.
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
            ' With row 2 selected, FreezePanes keeps row 1 in view while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            ' The header row is centered here, but the later column-wide alignments override it
            ' for columns A, D, E, F, G and H. Only the B and C headers stay centered.
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            ' AutoFit runs again after the header formatting, so the widths reflect the bold
            ' header text.
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            ' Any column wider than 80 is capped at 80, and its text is wrapped so that long
            ' narrations or names stay readable.
            For col = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                ' Each column is selected so its width can be read through Selection.ColumnWidth.
                ' Each pass ends by selecting that column's first cell.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, col + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, col + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, col + 1).select()
            Next col

            Try
                ' These are 1-based sheet columns. A, D, E and F are right-aligned, and G and H,
                ' the parent and primary group, are left-aligned. Application.Cells refers to the
                ' active sheet.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                ' Application.Cells(1, 4) is D1, so this pair sets column D. The following pairs
                ' set E, F, G and H in turn.
                Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 7).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.Cells(1, 8).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.Cells(1, 1).Select()
            Catch ex As Exception
            End Try

            Try
                ' Comma style is applied to E:F, the two amount columns, after the pasted text has
                ' been stripped to digits and a decimal point.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try

            ' Column H is deleted before column G on purpose. If G were deleted first, the primary
            ' group column would shift left into G, and "H:H" would then delete an empty column
            ' instead. Keep this order whenever either delete is moved.
            Try
                If Chk_PrimaryGroup.Checked = False Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("H:H").Delete()
                End If
            Catch ex As Exception

            End Try

            Try
                If Chk_Parent.Checked = False Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("G:G").Delete()
                End If
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            GlobalVariable1.EndProgressBar()
            Try
                ' This removes the fallback XML file, if one was used, after the sheet is
                ' finished.
                If System.IO.File.Exists(GlobalVariable1.pfFolderPath + "\WINCER\T_CAAT" + "\" + "test_Db.XML") = True Then
                    System.IO.File.Delete(GlobalVariable1.pfFolderPath + "\WINCER\T_CAAT" + "\" + "test_Db.XML")
                End If
            Catch ex As Exception
            End Try
            GlobalVariable1.FreezeHeaderRow()
            Try
                ' EmpCol and HormoniseColName share one Try, so an error in EmpCol also skips
                ' HormoniseColName.
                EmpCol()
                GlobalVariable1.HormoniseColName()
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' AutoFilter on A1 applies to the contiguous block of data around it. The sheet is
            ' new, so this turns the filter on.
            Globals.ThisAddIn.Application.Selection.AutoFilter()
        Catch ex As Exception
            ' This outer catch reports any error not handled earlier, such as one in the worksheet
            ' or clipboard steps. The run still reaches the EndProgressBar below.
            MessageBox.Show("Error: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
        ' Reached after a normal finish or the outer catch, but not after either Exit Sub. Both of
        ' those end the progress bar themselves.
        GlobalVariable1.EndProgressBar()
    End Sub

    ''' <summary>
    ''' The same listing over the expense ledgers, as ListOfLedgersDetails4VouchersWithGST does.
    ''' </summary>
    Private Sub ListOfLedgersDetails4VouchersWithOutGST()
        ' The current income list is kept so it can be put back afterwards.
        Dim IncomeLedgers As ArrayList = Ary_LedgersUnderIncomeVouchers
        ' For the length of the call, the income routine reads the expense ledgers through the
        ' field it normally uses.
        Ary_LedgersUnderIncomeVouchers = Ary_LedgersUnderExpenseVouchers
        Try
            ' The routine handles most of its own errors and may leave through Exit Sub. In either
            ' case control returns here normally.
            ListOfLedgersDetails4VouchersWithOutGST4Income()
        Finally
            ' Finally restores the income list even if the call throws, so later runs of the
            ' income routine see the income ledgers again.
            Ary_LedgersUnderIncomeVouchers = IncomeLedgers
        End Try
    End Sub
End Class
