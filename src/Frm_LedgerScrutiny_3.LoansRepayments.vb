' Fetches the vouchers of each loan ledger through an XML collection request, turns every ledger
' entry into a row of DGV_DisplayExt, and copies the rows into a new, formatted Excel sheet.
' LoanRepayments4Ledgers fills Ary_LoansRepaymentsLedgers over ODBC with the ledgers whose parent
' is Loans (Liability), so it has to run first for the list to be current. For each name,
' LoansRepayments escapes it into the shared Ledger field, builds the request in RequestXML, calls
' Response_TallyRequest for the reply, repairs accented letters and encoded line breaks, and
' parses the VOUCHER elements into grid rows. After the last ledger, both amount columns are cut
' down to digits and dots. The grid then reaches Excel through the clipboard, or a "No Records
' Found" sheet is added when there are no rows.
Imports System
Imports System.Data
Imports System.Data.OleDb
Imports System.IO
Imports PRISAREX_PF
Imports System.Web
Imports System.Security.Cryptography
Imports System.Text.RegularExpressions
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop
Imports System.Reflection
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_LedgerScrutiny_3
    Inherits System.Windows.Forms.Form

#Region "LoanRepayments"
    ''' <summary>
    ''' Reads Ary_LoansRepaymentsLedgers as it stands, so an empty list runs no request and leads
    ''' straight to the "No Records Found" sheet. The new sheet is always placed right after
    ''' whichever sheet is active when the procedure starts, in the active workbook. Rows from every
    ''' ledger share the one grid, so a failure part-way leaves earlier ledgers' rows in place for
    ''' the user to see.
    ''' </summary>
    Private Sub LoansRepayments()
        ' Screen updating and alerts are switched off here and restored only in the two Catch
        ' paths below. They keep the many Interop writes fast and stop Excel prompts from blocking
        ' the run.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' The data source is cleared before Rows.Clear because a bound DataGridView throws when
        ' its rows are cleared directly.
        DGV_DisplayExt.DataSource = Nothing
        DGV_DisplayExt.Rows.Clear()
        ' Becomes True only once the listing sheet has been added. The outer Catch reads it to
        ' decide whether the EmpRow and AutoFilter steps at the end still run after a failure.
        Dim SheetAdded As Boolean = False
        Try
            ' Started once for the whole run, while EndProgressBar is called at several points:
            ' once per ledger, on the skip and error exits, and at the end. Code that adds new
            ' exits should end the bar there too.
            GlobalVariable1.StartProgressBar1()
            Dim Response As String = Nothing
            ' RequestXML is declared outside this procedure and shared. It is reset once here, and
            ' each ledger then overwrites it with its own complete request before the reply is
            ' fetched.
            RequestXML = Nothing
            ' Each ledger gets its own request. Rows from all ledgers build up in the one grid and
            ' end up on a single sheet.
            For Each itm In Ary_LoansRepaymentsLedgers
                ' Ledger is declared outside this procedure and holds the escaped form used in the
                ' request. itm keeps the name as it was read, and that original form is the one
                ' shown in the per-ledger error message.
                Ledger = itm.ToString
                ' Each check below runs in turn, so every listed character found is rewritten.
                If Ledger.Contains("&") Then
                    ' This step must come before the character references below. Each of those
                    ' references starts with "&", and escaping "&" afterwards would turn "&#244;"
                    ' into "&amp;#244;". For example, "R&D Loan" becomes "R&amp;D Loan".
                    Try
                        ' The name is placed inside the request XML, so a bare "&" would make the
                        ' request malformed.
                        Ledger = Ledger.Replace("&", "&amp;")
                    Catch ex As Exception
                    End Try
                End If
                ' For example, a ledger named Loan "A" is requested as Loan A, with both quote
                ' characters gone.
                If Ledger.Contains("""") Then
                    Try
                        ' Quotes are removed, not escaped, because the name is wrapped in quotes
                        ' inside CHILDOF. A quote in the name would end that value early.
                        Ledger = Ledger.Replace("""", "")
                    Catch ex As Exception
                    End Try
                End If
                If Ledger.Contains("Â") Then
                    Try
                        ' Each accented letter is sent as its numeric character reference. The
                        ' same reference is tested again after the response comes back to decide
                        ' which letter to restore.
                        Ledger = Ledger.Replace("Â", "&#194;")
                    Catch ex As Exception
                    End Try
                End If
                ' Each number is the letter's Unicode code point written in decimal. Ĉ is U+0108,
                ' which is 264, so it is sent as "&#264;". Every letter in the list has its own
                ' test, and several can apply to one name.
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
                ' Lower-case letters need tests of their own because Contains and Replace compare
                ' characters exactly, without folding case. For example, "Côte Loan" becomes
                ' "C&#244;te Loan" in this block and in no earlier one.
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
                ' This Else belongs only to the test for "ẑ". It runs for any name without that
                ' letter, even one changed by the earlier tests, and it changes nothing in either
                ' case.
                If Ledger.Contains("ẑ") Then
                    Try
                        Ledger = Ledger.Replace("ẑ", "&#7825;")
                    Catch ex As Exception
                    End Try
                Else
                    ' No-op. Names with none of the listed characters are sent unchanged.
                    Ledger = Ledger
                End If
                ' Angle brackets are escaped after the "&" step, so the "&" inside "&lt;" and
                ' "&gt;" is not escaped again. For example, "A<B>" is sent as "A&lt;B&gt;".
                Ledger = Ledger.Replace("<", "&lt;").Replace(">", "&gt;")
                Try
                    ' Dates go out as day/month/year without zero padding, inside quotes. For
                    ' example, day 5 and month 3 give "5/3/" followed by the four-digit year. The
                    ' collection asks for vouchers under the one ledger named in CHILDOF.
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
                                                  "<SVFROMDATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Chr(34) & Dtp_StartDate_Ext.Value.Day & "/" & Dtp_StartDate_Ext.Value.Month & "/" & Dtp_StartDate_Ext.Value.Year & Chr(34) & "</SVFROMDATE>" &
                                                  "<SVTODATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Chr(34) & Dtp_EndDate_Ext.Value.Day & "/" & Dtp_EndDate_Ext.Value.Month & "/" & Dtp_EndDate_Ext.Value.Year & Chr(34) & "</SVTODATE>" &
                                                  "</STATICVARIABLES>" &
                                                  "<TDL>" &
                                                  "<TDLMESSAGE>" &
                                                  "<COLLECTION NAME=" & Chr(34) & "Vouchers of Party" & Chr(34) & " ISMODIFY=" & Chr(34) & "No" & Chr(34) & ">" &
                                                  "<TYPE>" & "VOUCHERS:LEDGER" & "</TYPE>" &
                                                  "<CHILDOF>" & Chr(34) & Ledger & Chr(34) & "</CHILDOF>" &
                                                  "<FETCH>" & "ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY" & "</FETCH>" &
                                                  "</COLLECTION>" &
                                                  "</TDLMESSAGE>" &
                                                  "</TDL>" &
                                                  "</DESC>" &
                                                  "</BODY>" &
                                                  "</ENVELOPE>"

                    Response = Nothing
                    ' Response_TallyRequest is called with no argument. The request just built in
                    ' RequestXML is the only state this loop sets before the call. If the call
                    ' throws, the Catch below ends the whole procedure.
                    Response = Response_TallyRequest()
                    Try
                        ' The restore is chosen from the reference that went into the request.
                        ' Every "?" and every U+FFFD replacement character in the whole response
                        ' becomes that one letter, genuine question marks included.
                        If Ledger.Contains("&#194;") Then
                            ' If the reply came back as Nothing, each Replace throws and its own
                            ' Try swallows the error. Response stays Nothing, and the
                            ' empty-response check after the request Try then skips this ledger.
                            Try
                                Response = Response.Replace("?", "Â")
                            Catch ex As Exception
                            End Try
                            Try
                                Response = Response.Replace("�", "Â")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#264;") Then
                            Try
                                Response = Response.Replace("?", "Ĉ")
                            Catch ex As Exception
                            End Try
                            Try
                                Response = Response.Replace("�", "Ĉ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#202;") Then
                            Try
                                Response = Response.Replace("?", "Ê")
                            Catch ex As Exception
                            End Try
                            Try
                                Response = Response.Replace("�", "Ê")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#284;") Then
                            Try
                                Response = Response.Replace("?", "Ĝ")
                            Catch ex As Exception
                            End Try
                            Try
                                Response = Response.Replace("�", "Ĝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#292;") Then
                            Try
                                Response = Response.Replace("?", "Ĥ")
                            Catch ex As Exception
                            End Try
                            Try
                                Response = Response.Replace("�", "Ĥ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#206;") Then
                            Try
                                Response = Response.Replace("?", "Î")
                            Catch ex As Exception
                            End Try
                            Try
                                Response = Response.Replace("�", "Î")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#308;") Then
                            Try
                                Response = Response.Replace("?", "Ĵ")
                            Catch ex As Exception
                            End Try
                            Try
                                Response = Response.Replace("�", "Ĵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#212;") Then
                            Try
                                Response = Response.Replace("?", "Ô")
                            Catch ex As Exception
                            End Try
                            Try
                                Response = Response.Replace("�", "Ô")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#348;") Then
                            Try
                                Response = Response.Replace("?", "Ŝ")
                            Catch ex As Exception
                            End Try
                            Try
                                Response = Response.Replace("�", "Ŝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#219;") Then
                            Try
                                Response = Response.Replace("?", "Û")
                            Catch ex As Exception
                            End Try
                            Try
                                Response = Response.Replace("�", "Û")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#372;") Then
                            Try
                                Response = Response.Replace("?", "Ŵ")
                            Catch ex As Exception
                            End Try
                            Try
                                Response = Response.Replace("�", "Ŵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#374;") Then
                            Try
                                Response = Response.Replace("?", "Ŷ")
                            Catch ex As Exception
                            End Try
                            Try
                                Response = Response.Replace("�", "Ŷ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#7824;") Then
                            Try
                                Response = Response.Replace("?", "Ẑ")
                            Catch ex As Exception
                            End Try
                            Try
                                Response = Response.Replace("�", "Ẑ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#226;") Then
                            Try
                                Response = Response.Replace("?", "â")
                            Catch ex As Exception
                            End Try
                            Try
                                Response = Response.Replace("�", "â")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#265;") Then
                            Try
                                Response = Response.Replace("?", "ĉ")
                            Catch ex As Exception
                            End Try
                            Try
                                Response = Response.Replace("�", "ĉ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#234;") Then
                            Try
                                Response = Response.Replace("?", "ê")
                            Catch ex As Exception
                            End Try
                            Try
                                Response = Response.Replace("�", "ê")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#285;") Then
                            Try
                                Response = Response.Replace("?", "ĝ")
                            Catch ex As Exception
                            End Try
                            Try
                                Response = Response.Replace("�", "ĝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#293;") Then
                            Try
                                Response = Response.Replace("?", "ĥ")
                            Catch ex As Exception
                            End Try
                            Try
                                Response = Response.Replace("�", "ĥ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#238;") Then
                            Try
                                Response = Response.Replace("?", "î")
                            Catch ex As Exception
                            End Try
                            Try
                                Response = Response.Replace("�", "î")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#309;") Then
                            Try
                                Response = Response.Replace("?", "ĵ")
                            Catch ex As Exception
                            End Try
                            Try
                                Response = Response.Replace("�", "ĵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#244;") Then
                            Try
                                Response = Response.Replace("?", "ô")
                            Catch ex As Exception
                            End Try
                            Try
                                Response = Response.Replace("�", "ô")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#349;") Then
                            Try
                                Response = Response.Replace("?", "ŝ")
                            Catch ex As Exception
                            End Try
                            Try
                                Response = Response.Replace("�", "ŝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#251;") Then
                            Try
                                Response = Response.Replace("?", "û")
                            Catch ex As Exception
                            End Try
                            Try
                                Response = Response.Replace("�", "û")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#373;") Then
                            Try
                                Response = Response.Replace("?", "ŵ")
                            Catch ex As Exception
                            End Try
                            Try
                                Response = Response.Replace("�", "ŵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#375;") Then
                            Try
                                Response = Response.Replace("?", "ŷ")
                            Catch ex As Exception
                            End Try
                            Try
                                Response = Response.Replace("�", "ŷ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#7825;") Then
                            Try
                                Response = Response.Replace("?", "ẑ")
                            Catch ex As Exception
                            End Try
                            Try
                                Response = Response.Replace("�", "ẑ")
                            Catch ex As Exception
                            End Try
                        Else
                            ' With no accented letter in the name, every "?" in the response is
                            ' deleted.
                            Response = Response.Replace("?", "")
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        ' Errors from HttpReplace are swallowed here, so they never reach the
                        ' Catch below that ends the procedure. Only failures in building the
                        ' request or fetching the reply take that exit.
                        GlobalVariable1.HttpReplace()
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    ' A failure while building or sending the request ends the whole procedure at
                    ' this ledger. Rows already gathered for earlier ledgers stay in the grid, but
                    ' no sheet is written.
                    GlobalVariable1.EndProgressBar()
                    MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try
                Try
                    ' Called again after the request Try finishes normally. Its errors are also
                    ' ignored, so parsing goes ahead whatever this call does.
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception
                End Try
                ' The progress bar is ended once per ledger, inside the loop.
                GlobalVariable1.EndProgressBar()


                ' The message shows the escaped name, so a ledger such as "R&D Loan" is announced
                ' as "R&amp;D Loan" here.
                processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")
                ' In VB, a String compared with "= Nothing" is also true for "". So an empty
                ' response skips this ledger too, and the remaining ledgers are still read.
                If Response = Nothing Then
                    GlobalVariable1.EndProgressBar()
                    Continue For
                End If
                Try
                    ' The raw reply text is cleaned with a regular expression before any XML
                    ' parsing, because the patterns are entity spellings in the text, not parsed
                    ' characters.
                    Dim input_xml As String = Response ' method that returns xml
                    ' The alternatives strip encoded CR LF, LF, CR and &quot; from the raw text
                    ' before parsing. Quote characters inside names and narrations therefore
                    ' vanish from the result.
                    Dim configuration As String = "&#13;&#10;|&#10;|&#13;|&quot;"
                    Dim rgx As Regex = New Regex(configuration, RegexOptions.Compiled)
                    ' Regex.Replace removes every match in one pass. If it throws, the Catch keeps
                    ' the reply unchanged and parsing is attempted on it anyway.
                    Dim result As String = rgx.Replace(input_xml, "")
                    Response = result
                Catch ex As Exception
                End Try
                Try
                    ' Chr(5) is not allowed in XML 1.0 and would make XmlDocument.Load throw, so
                    ' it is turned into a space.
                    Response = Response.Replace(Chr(5), " ")
                Catch ex As Exception
                End Try
                ' Any error in this block that no inner handler catches, including a failed
                ' fallback load, lands in the Catch that shows this ledger's name. The loop then
                ' moves on to the next ledger.
                Try

                    ' A fresh document is built for each ledger, so nodes from an earlier reply
                    ' can never mix into this one.
                    Dim doc As XmlDocument = New XmlDocument()
                    Try
                        ' If the text will not parse, the fallback runs GetNewXMLFile on it and
                        ' loads test_Db.XML from the fixed path. If that load also throws, the
                        ' outer Catch names this ledger in a message and skips its rows.
                        doc.Load(New StringReader(Response))
                    Catch ex As Exception
                        GetNewXMLFile(Response)
                        doc.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                    End Try
                    ' Only VOUCHER elements at this exact path are read. Any other shape of
                    ' response yields no rows.
                    Dim nodes As XmlNodeList = doc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")
                    Try
                        ' Each voucher yields at least one grid row. That row is added before its
                        ' entries are read, so it exists even when the voucher has no ledger
                        ' lines.
                        For Each node As XmlNode In nodes
                            ' These start as "" so that a voucher missing any of these children
                            ' still puts empty text in its cells rather than Nothing.
                            Dim VOUCHERTYPENAME As String = "", DATE_P As String = "", VOUCHERNUMBER As String = ""
                            ' ADDRESS stays Nothing when DATE is absent or empty, so that
                            ' voucher's date cell is left without a value.
                            Dim ADDRESS As String = Nothing
                            Try
                                ' SelectSingleNode returns Nothing for a missing child, and the
                                ' InnerText call then throws. The Catch leaves the failing field
                                ' and all fields after it as "".
                                DATE_P = node.SelectSingleNode("DATE").InnerText
                                VOUCHERTYPENAME = node.SelectSingleNode("VOUCHERTYPENAME").InnerText
                                VOUCHERNUMBER = node.SelectSingleNode("VOUCHERNUMBER").InnerText
                            Catch ex As Exception
                            End Try

                            Try
                                ' DATE_P starts as "", so a voucher without DATE keeps an empty
                                ' date. DATE is read as yyyymmdd: characters 1-4 are the year,
                                ' 5-6 the month and 7-8 the day.
                                If DATE_P IsNot Nothing AndAlso DATE_P <> "" Then
                                    ' The CDate result is overwritten on the next line, so this
                                    ' call only decides which path builds the same text.
                                    ADDRESS = CDate(DATE_P.Substring(6, 2) & "/" & DATE_P.Substring(4, 2) & "/" & DATE_P.Substring(0, 4))
                                    ' For DATE "20230415", the day is "15", the month is "04" and
                                    ' the year is "2023". ADDRESS becomes "15 " &
                                    ' getMonthName("04") & " 2023", which is kept as text and
                                    ' never turned into a date value.
                                    ADDRESS = DATE_P.Substring(6, 2) & " " & getMonthName(DATE_P.Substring(4, 2)) & " " & DATE_P.Substring(0, 4)
                                End If
                            Catch ex As Exception
                                ' A DATE shorter than eight characters makes Substring throw here
                                ' as well. That escapes to the Try around the voucher loop and
                                ' drops the rest of this ledger's vouchers.
                                ADDRESS = DATE_P.Substring(6, 2) & " " & getMonthName(DATE_P.Substring(4, 2)) & " " & DATE_P.Substring(0, 4)
                            End Try
                            ' Assigning 6 again when the grid already has six columns keeps the
                            ' existing columns. The Try stops any error here from skipping the
                            ' voucher.
                            Try
                                DGV_DisplayExt.Refresh()
                                ' Six cells must exist before Cells(5) is written. Column order is
                                ' date, ledger, voucher type, number, debit, credit.
                                DGV_DisplayExt.ColumnCount = 6
                            Catch ex As Exception
                            End Try

                            ' This row is filled by the first entry found in any of the three
                            ' entry lists below. If the voucher has no entries, the row keeps its
                            ' date, type and number with ledger and amounts blank.
                            DGV_DisplayExt.Rows.Add()
                            ' Only date, voucher type and number are written here. The ledger name
                            ' and amount cells of this row wait for the first entry found in the
                            ' lists below.
                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = ADDRESS
                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VOUCHERTYPENAME
                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VOUCHERNUMBER
                            ' i counts entries across all three lists of one voucher and is not
                            ' reset between them. Only the very first entry fills the row above,
                            ' and every later entry adds a row that repeats the date, type and
                            ' number.
                            Dim Entries As XmlNodeList = node.SelectNodes("LEDGERENTRIES.LIST")
                            ' i is declared per voucher, so each voucher starts again at 0. It
                            ' rises across all three entry lists.
                            Dim i As Integer = 0
                            For Each entry As XmlNode In Entries
                                ' Only the first entry of the voucher writes into the row that was
                                ' added before the lists were read. Every later entry adds its own
                                ' row first.
                                If i = 0 Then
                                    Dim LEDGERNAME As String = "", AMOUNT As String = ""
                                    Try
                                        ' A missing LEDGERNAME leaves both values as "", since
                                        ' AMOUNT is read after it. A missing AMOUNT keeps the name
                                        ' and leaves the amount "", which then goes to the credit
                                        ' column as empty text.
                                        LEDGERNAME = entry.SelectSingleNode("LEDGERNAME").InnerText
                                        AMOUNT = entry.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    ' This list loop has no Try of its own. An error inside it
                                    ' escapes to the Try around the voucher loop and drops this
                                    ' voucher's remaining entries and all later vouchers of the
                                    ' ledger.
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LEDGERNAME
                                    ' A "-" anywhere in the amount sends it to the debit column.
                                    ' Anything else goes to credit.
                                    If AMOUNT.Contains("-") = True Then
                                        ' When the amount contains "=", only the piece after the
                                        ' first "=" is kept. Any further "=" pieces are ignored.
                                        If AMOUNT.Contains("=") = True Then
                                            Dim AMT As String()
                                            ' Split on "=" returns every piece, and only index 1
                                            ' is used. For an amount text such as "X=-₹ 1,200.00",
                                            ' the pieces are "X" and "-₹ 1,200.00", and the next
                                            ' line keeps "1,200.00".
                                            AMT = AMOUNT.Split("="c)
                                            ' After this, the cleanup pass after the ledger loop
                                            ' removes the comma, so the cell ends as "1200.00".
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = AMT(1).Replace("-₹ ", "")
                                        Else
                                            ' The sign is dropped so debits show as positive
                                            ' figures.
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = AMOUNT.Replace("-", "")
                                        End If
                                    Else
                                        ' This branch handles amounts with no "-" at all. The
                                        ' piece after the first "=" goes to the credit column in
                                        ' the same way as the debit piece does.
                                        If AMOUNT.Contains("=") = True Then
                                            Dim AMT As String()
                                            AMT = AMOUNT.Split("="c)
                                            ' Credit pieces have " ₹ " removed. Any other symbol
                                            ' is left for the digit filter after the loop.
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = AMT(1).Replace(" ₹ ", "")
                                        Else
                                            ' For example, "750.00" is stored as it is in the
                                            ' credit column. "750.00 Cr" would become "750.00"
                                            ' only in the digit filter after the loop.
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = AMOUNT
                                        End If
                                    End If
                                Else
                                    ' Second and later entries of a voucher each get their own
                                    ' row.
                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 6
                                    Catch ex As Exception
                                    End Try
                                    ' Each additional entry repeats the voucher's date, type and
                                    ' number, so every row of the sheet can be read alone.
                                    DGV_DisplayExt.Rows.Add()
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = ADDRESS
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VOUCHERTYPENAME
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VOUCHERNUMBER
                                    Dim LEDGERNAME As String = "", AMOUNT As String = ""
                                    Try
                                        LEDGERNAME = entry.SelectSingleNode("LEDGERNAME").InnerText
                                        AMOUNT = entry.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LEDGERNAME
                                    If AMOUNT.Contains("-") = True Then
                                        If AMOUNT.Contains("=") = True Then
                                            Dim AMT As String()
                                            AMT = AMOUNT.Split("="c)
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = AMT(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = AMOUNT.Replace("-", "")
                                        End If
                                    Else
                                        If AMOUNT.Contains("=") = True Then
                                            Dim AMT As String()
                                            AMT = AMOUNT.Split("="c)
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = AMT(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = AMOUNT
                                        End If
                                    End If
                                End If
                                ' The counter rises after both branches, so only the entry seen
                                ' when i is 0 shares the voucher's first row.
                                i = i + 1
                            Next
                            Try
                                ' Vouchers that carry ALLLEDGERENTRIES.LIST are handled like
                                ' LEDGERENTRIES.LIST. An error here drops only the rest of this
                                ' list for this voucher.
                                Dim Entries_2 As XmlNodeList = node.SelectNodes("ALLLEDGERENTRIES.LIST")
                                ' i is still 0 here only when LEDGERENTRIES.LIST had no entries.
                                ' In that case the first entry of this list fills the voucher's
                                ' first row.
                                For Each entry As XmlNode In Entries_2
                                    If i = 0 Then
                                        Dim LEDGERNAME As String = "", AMOUNT As String = ""
                                        Try
                                            LEDGERNAME = entry.SelectSingleNode("LEDGERNAME").InnerText
                                            AMOUNT = entry.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception
                                        End Try
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LEDGERNAME
                                        If AMOUNT.Contains("-") = True Then
                                            If AMOUNT.Contains("=") = True Then
                                                Dim AMT As String()
                                                AMT = AMOUNT.Split("="c)
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = AMT(1).Replace("-₹ ", "")
                                            Else
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = AMOUNT.Replace("-", "")
                                            End If
                                        Else
                                            If AMOUNT.Contains("=") = True Then
                                                Dim AMT As String()
                                                AMT = AMOUNT.Split("="c)
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = AMT(1).Replace(" ₹ ", "")
                                            Else
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = AMOUNT
                                            End If
                                        End If
                                    Else
                                        Try
                                            DGV_DisplayExt.Refresh()
                                            DGV_DisplayExt.ColumnCount = 6
                                        Catch ex As Exception
                                        End Try
                                        DGV_DisplayExt.Rows.Add()
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = ADDRESS
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VOUCHERTYPENAME
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VOUCHERNUMBER
                                        Dim LEDGERNAME As String = "", AMOUNT As String = ""
                                        Try
                                            LEDGERNAME = entry.SelectSingleNode("LEDGERNAME").InnerText
                                            AMOUNT = entry.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception
                                        End Try
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LEDGERNAME
                                        If AMOUNT.Contains("-") = True Then
                                            If AMOUNT.Contains("=") = True Then
                                                Dim AMT As String()
                                                AMT = AMOUNT.Split("="c)
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = AMT(1).Replace("-₹ ", "")
                                            Else
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = AMOUNT.Replace("-", "")
                                            End If
                                        Else
                                            If AMOUNT.Contains("=") = True Then
                                                Dim AMT As String()
                                                AMT = AMOUNT.Split("="c)
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = AMT(1).Replace(" ₹ ", "")
                                            Else
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = AMOUNT
                                            End If
                                        End If
                                    End If
                                    i = i + 1
                                Next
                            Catch ex As Exception
                            End Try
                            Try
                                ' Inventory vouchers keep their ledger lines under the accounting
                                ' allocations of each inventory entry, so these are read as well.
                                Dim Entries_3 As XmlNodeList = node.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                                ' The relative path collects the accounting allocations under
                                ' every inventory entry of this voucher, in document order, as one
                                ' list.
                                For Each entry As XmlNode In Entries_3
                                    ' i is 0 here only when both earlier lists were empty, so the
                                    ' rules for filling the first row carry on across all three
                                    ' lists.
                                    If i = 0 Then
                                        Dim LEDGERNAME As String = "", AMOUNT As String = ""
                                        Try
                                            LEDGERNAME = entry.SelectSingleNode("LEDGERNAME").InnerText
                                            AMOUNT = entry.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception
                                        End Try
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LEDGERNAME
                                        If AMOUNT.Contains("-") = True Then
                                            If AMOUNT.Contains("=") = True Then
                                                Dim AMT As String()
                                                AMT = AMOUNT.Split("="c)
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = AMT(1).Replace("-₹ ", "")
                                            Else
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = AMOUNT.Replace("-", "")
                                            End If
                                        Else
                                            If AMOUNT.Contains("=") = True Then
                                                Dim AMT As String()
                                                AMT = AMOUNT.Split("="c)
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = AMT(1).Replace(" ₹ ", "")
                                            Else
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = AMOUNT
                                            End If
                                        End If
                                    Else
                                        Try
                                            DGV_DisplayExt.Refresh()
                                            DGV_DisplayExt.ColumnCount = 6
                                        Catch ex As Exception
                                        End Try
                                        DGV_DisplayExt.Rows.Add()
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = ADDRESS
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VOUCHERTYPENAME
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VOUCHERNUMBER
                                        Dim LEDGERNAME As String = "", AMOUNT As String = ""
                                        Try
                                            LEDGERNAME = entry.SelectSingleNode("LEDGERNAME").InnerText
                                            AMOUNT = entry.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception
                                        End Try
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LEDGERNAME
                                        If AMOUNT.Contains("-") = True Then
                                            If AMOUNT.Contains("=") = True Then
                                                Dim AMT As String()
                                                AMT = AMOUNT.Split("="c)
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = AMT(1).Replace("-₹ ", "")
                                            Else
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = AMOUNT.Replace("-", "")
                                            End If
                                        Else
                                            If AMOUNT.Contains("=") = True Then
                                                Dim AMT As String()
                                                AMT = AMOUNT.Split("="c)
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = AMT(1).Replace(" ₹ ", "")
                                            Else
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = AMOUNT
                                            End If
                                        End If
                                    End If
                                    i = i + 1
                                Next
                            Catch ex As Exception
                            End Try
                        Next
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    ' The message uses itm, the name as read from the list, not the escaped Ledger
                    ' text that went into the request.
                    MessageBox.Show("Error in reading " & itm.ToString & " transactions: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Try
            Next
            ' A single Try covers the whole pass. One failing row stops the cleanup of that row
            ' and of every row after it, while rows already cleaned keep their new text.
            Try
                ' This pass turns both amount columns into plain numeric text. For example,
                ' "1,234.50 Dr" becomes "1234.50", because everything except the digits 0-9 and
                ' "." is removed.
                For i As Integer = 0 To DGV_DisplayExt.Rows.Count - 1 Step 1
                    ' A cell that was never written, such as the debit cell of a credit row, still
                    ' holds Nothing and is skipped.
                    If DGV_DisplayExt.Rows(i).Cells(4).Value IsNot Nothing Then
                        ' Debit text loses every "-" first, including any left inside a piece
                        ' taken after "=".
                        DGV_DisplayExt.Rows(i).Cells(4).Value = DGV_DisplayExt.Rows(i).Cells(4).Value.ToString.Replace("-", "")
                        ' The cell value is an Object and is turned into a String here by implicit
                        ' conversion. After the line above, it already holds a String.
                        Dim strTest As String = DGV_DisplayExt.Rows(i).Cells(4).Value
                        If (strTest = Nothing) Then
                        Else
                            ' For Each walks the string as it was before the loop started. Each
                            ' Replace removes all copies of that character at once, so later
                            ' repeats of it are harmless.
                            For Each strOneChar As Char In strTest
                                ' For example, "₹ 1,200.00" keeps "1", "2", "0", "0", "." and the
                                ' last two "0"s. The currency sign, the space and the comma are
                                ' removed, which leaves "1200.00". Text that has more than one "."
                                ' keeps all of them.
                                Select Case strOneChar
                                    Case "0".Chars(0) To "9".Chars(0), "."
                                    Case Else
                                        strTest = strTest.Replace(strOneChar, String.Empty)
                                End Select
                            Next strOneChar
                        End If
                        ' The cleaned text is written back as a string. The number type is decided
                        ' only when Excel receives the pasted text.
                        DGV_DisplayExt.Rows(i).Cells(4).Value = strTest
                    End If
                    If DGV_DisplayExt.Rows(i).Cells(5).Value IsNot Nothing Then
                        ' Credit text has no separate "-" step. Credit amounts come only from
                        ' amounts without "-", and the digit filter removes any other sign anyway.
                        Dim strTest As String = DGV_DisplayExt.Rows(i).Cells(5).Value
                        ' An empty cell text compares equal to Nothing and is left as it is.
                        If (strTest = Nothing) Then
                        Else
                            For Each strOneChar As Char In strTest
                                Select Case strOneChar
                                    Case "0".Chars(0) To "9".Chars(0), "."
                                    Case Else
                                        strTest = strTest.Replace(strOneChar, String.Empty)
                                End Select
                            Next strOneChar
                        End If
                        DGV_DisplayExt.Rows(i).Cells(5).Value = strTest
                    End If
                Next i
            Catch ex As Exception
            End Try
            ' These alignments affect only the grid shown on the form. The sheet gets its own
            ' alignment after the paste.
            DGV_DisplayExt.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_DisplayExt.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            ' GFName is set before either sheet path is taken, so it holds "LoanRepayments"
            ' whether or not any rows were found.
            GFName = "LoanRepayments"

            ' With no rows, a sheet saying "No Records Found" is added in place of the listing.
            If DGV_DisplayExt.RowCount = 0 Then
                ' Rows.Count is zero, which means no ledger produced a voucher. This covers an
                ' empty ledger list as well as ledgers whose replies were empty or failed to
                ' parse.
                GlobalVariable1.EndProgressBar()
                Try
                    ' Worksheets.Add with After makes the new sheet the active one. Every later
                    ' ActiveSheet call in this procedure relies on that.
                    Dim ws As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                    ' The base name is the same one the listing sheet uses. The actual sheet name
                    ' comes from ListOfSheetNames.
                    Dim fileName As String = "LoanRepayments"
                    Try
                        ' If the rename throws, the sheet keeps the default name Excel gave it.
                        SheetFileName = ListOfSheetNames(fileName)
                        ' Renaming ActiveSheet works because the sheet just added is the active
                        ' one.
                        Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
                    Catch ex As Exception
                    End Try
                    ' This address is the last cell of the 16384-column by 1048576-row grid, so
                    ' the whole sheet is selected. The bold on the next lines therefore applies to
                    ' every cell.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    ' The whole new sheet is cleared before the message is written, and the
                    ' selection stays on the full grid for the bold step.
                    Globals.ThisAddIn.Application.Selection.ClearContents
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "No Records Found"
                    ' Since Selection is still the full-sheet range, every cell turns bold,
                    ' including A1.
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    ' Leaving here skips the EmpRow and AutoFilter steps at the end of the
                    ' procedure.
                    Exit Sub
                Catch ex As Exception
                End Try
                ' Reached only when a step inside the Try threw. In that case the new sheet may
                ' exist without its name, its message or both.
                Exit Sub
            End If

            ' As in the empty branch, the sheet goes right after the active one and becomes active
            ' itself. Every ActiveSheet call below relies on that.
            Dim ws_Master As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            ' From here on, a failure reaching the outer Catch no longer skips the closing EmpRow
            ' and AutoFilter steps.
            SheetAdded = True
            Dim filename_Master As String = "LoanRepayments"
            Try
                ' A failed rename leaves the default name and does not stop the paste. The Try
                ' keeps the rest of the listing going.
                SheetFileName = ListOfSheetNames(filename_Master)
                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
            Catch ex As Exception
            End Try
            Try
                ' Errors from GlobalVariable1.Delimiters are ignored, so they never stop the
                ' header and paste steps that follow.
                GlobalVariable1.Delimiters
            Catch ex As Exception
            End Try
            ' With the six columns set during parsing, count is 5, and the loop writes header
            ' cells (1,1) to (1,6), which are A1 to F1.
            Dim count As Integer = DGV_DisplayExt.Columns.Count - 1
            For i = 0 To count Step 1
                ' Row 1 gets the grid's header texts, one per column in grid order.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = DGV_DisplayExt.Columns(i).HeaderText.ToString
            Next
            Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            ' Missing.Value fills the optional second argument of Range in the late-bound call on
            ' the next lines.
            Dim misValue As Object = System.Reflection.Missing.Value
            With xlWorkSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True
                ' Headers are left out of the copy because row 1 already holds them. This replaces
                ' whatever the user had on the clipboard.
                DGV_DisplayExt.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                ' SelectAll selects every cell, so GetClipboardContent covers all rows and columns
                ' in the grid's display order.
                DGV_DisplayExt.SelectAll()
                ' The UnicodeText form puts a tab between cells and a line break between rows.
                ' Excel's Paste splits it back into cells, so grid column n lands in sheet column
                ' n.
                Dim da_IT As String = TryCast(DGV_DisplayExt.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                ' The text is put on the system clipboard, because the Paste call on the sheet
                ' reads from there.
                Clipboard.SetText(da_IT, TextDataFormat.UnicodeText)
                ' Data is pasted from row 3, so row 2 stays empty between the headers and the
                ' first voucher.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A3").Select
                ' Paste writes at the active cell, which the Select on the line before sets to A3.
                Globals.ThisAddIn.Application.ActiveSheet.Paste
            End With
            ' After this call, the procedure reaches the sheet only through ActiveSheet and never
            ' uses xlWorkSheet again.
            releaseObject1(xlWorkSheet)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns().autofit()
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange().VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            ' This sets the base alignment for the used range. Later steps override it for the
            ' header row and for columns A, D, E and F.
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange().HorizontalAlignment() = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment() = Excel.XlHAlign.xlHAlignLeft
            ' Row 2 is selected before FreezePanes so that only the header row above it is frozen.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            ' Tracing the order of the alignment steps: row 1 is centred here, and then the whole
            ' of columns A, D, E and F is right-aligned below. In the end B1 and C1 stay centred,
            ' while A1, D1, E1 and F1 are right-aligned.
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns().autofit()
            Dim intCounter As Object
            ' Columns wider than 80 after autofit are capped at 80 and set to wrap.
            For intCounter = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                ' intCounter is an Object, and the loop bound is read once when the loop starts.
                ' The headers begin in A1, so UsedRange starts at column A, and intCounter + 1 is
                ' the sheet column number.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, intCounter + 1).entirecolumn.select()
                ' With one entire column selected, Selection.ColumnWidth is that column's width
                ' after the autofit above.
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, intCounter + 1).entirecolumn.WrapText = True
                End If
                ' Selecting a single cell ends each pass, so no whole-column selection is left
                ' over from the width check.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, intCounter + 1).select()
            Next intCounter
            Try
                ' Column A is right-aligned here. This comes after the left alignment set above,
                ' so right alignment is what remains.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                ' Columns D, E and F hold voucher number, debit and credit, and are right-aligned.
                Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                ' Application.Cells refers to the cells of the active sheet, which is still the
                ' listing sheet added above.
                Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 1).select()

            Catch ex As Exception
            End Try
            Try
                ' Debit and credit in E:F get the built-in Comma number style. If the style name
                ' is not found, the Catch leaves the columns unformatted.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select()
                ' Applying the Comma style to the whole columns also reaches the header cells E1
                ' and F1, and only the number format of those text cells changes.
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception
            End Try
            ' The selection goes back to A1 before the progress bar ends and the closing steps
            ' run.
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            ' This call runs only on the normal path. The failure path through the outer Catch
            ' does not end the bar here.
            GlobalVariable1.EndProgressBar()

            Try
                ' The fallback XML file is removed only when the run reaches this point. The
                ' empty-result and failure exits leave it on disk.
                If System.IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") = True Then
                    ' A delete that fails is ignored, so the sheet already built stays as it is.
                    System.IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try
            ' Unlike the calls around it, this call has no Try of its own. A throw goes to the
            ' outer Catch, which skips HormoniseColName but still runs EmpRow and AutoFilter,
            ' because SheetAdded is True by now.
            GlobalVariable1.FreezeHeaderRow
            Try
                ' HormoniseColName runs after the header row, paste and freeze are in place. Its
                ' errors are swallowed.
                GlobalVariable1.HormoniseColName
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
        Catch ex As Exception
            ' Only this failure path restores screen updating and alerts within this procedure.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            ' A failure before the listing sheet is added ends the procedure here. A failure after
            ' it falls through to the closing steps below.
            If Not SheetAdded Then Exit Sub
        End Try
        Try
            ' Runs after the sheet is complete, or after a failure once the sheet exists. Its
            ' errors do not reach the user.
            EmpRow()
        Catch ex As Exception
        End Try
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' A1 is selected first so that AutoFilter is applied from the header row's first cell.
            ' Any error is ignored, and the procedure ends normally.
            Globals.ThisAddIn.Application.Selection.AutoFilter()
        Catch ex As Exception
        End Try
    End Sub
#End Region

End Class
