' Builds a monthly purchase register sheet in the active Excel workbook from voucher data fetched
' ledger by ledger. For each ledger ticked in the checklist, the method escapes the name and sends
' an XML collection export request for the month's vouchers. It then repairs and cleans the
' response text, parses it, and adds rows for each purchase voucher and its entries to
' DGV_DisplayExt. After all ledgers are done, it can fill parent and primary-group columns over
' ODBC, reduces amounts to digits, and picks a sheet name from MonthName and the details or
' summary choice. The grid is pasted into a new sheet, then formatted and sorted; in summary mode
' it is trimmed to rows with an amount in column E, and unticked optional columns are deleted by
' header text. Shared form fields such as Ledger, RequestXML, GFName and Ary_SelectedMonthNames
' carry state between these steps and the rest of the class.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools.Ribbon
Imports System.Data.OleDb

Imports System.Data.SqlClient
Imports Microsoft.Office.Tools.Excel

Imports Newtonsoft.Json

Imports System.Text.RegularExpressions

Imports System.IO
Imports System.Net.Http
Imports System.Web
Imports ADODB
Imports System.Drawing.Printing

Imports System.Management
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports System.Drawing.Text

Imports System.Xml
Imports System.Runtime.InteropServices
Imports System.Data.Odbc
Imports System.Xml.Serialization
Imports WINCER_PF

Partial Public Class Frm_PurchaseRegisters
    Inherits System.Windows.Forms.Form

    Private Sub PurchaseVouchers_MonthlyLedgerWise4AutoSeries()

        ' Screen updating and alerts are switched off before any sheet work, so adding sheets,
        ' pasting, sorting and deleting rows and columns later in the method happen without
        ' redrawing Excel after each step or raising prompts in between.
        STartProgressBar()
        processThread.Show("Extracting the Results...Please wait...")
        xlApp.ScreenUpdating = False
        xlApp.DisplayAlerts = False

        ' The grid is emptied once before the ledger loop, so each run starts from an empty
        ' register.
        DGV_DisplayExt.DataSource = Nothing
        ' A DataGridView does not allow Rows.Clear while it is bound to a data source, which is
        ' why the source is dropped on the line before. From here on, rows are added to the grid
        ' by hand only.
        DGV_DisplayExt.Rows.Clear()

        ' TallyResponse holds the raw response for the current ledger. Every cleanup step below
        ' rewrites it in place, and it is replaced completely when the next ledger is requested.
        Dim TallyResponse As String = Nothing

        ' Counter for the header-based column deletion near the end of the method. It is declared
        ' here but is not used before that loop.
        Dim is_ChildOf_C As Integer

        '4. Monthly Ledgerwise.....
        Try

            StartProgressBar1()

            Dim response1_Str As String = Nothing

            ' RequestXML is a shared field, not a local. It is cleared once here and set again for
            ' each ledger before Response_TallyRequest is called, which takes no arguments.
            RequestXML = Nothing
            ' All checked ledgers add rows to the one grid. A voucher returned for more than one
            ' checked ledger is added once for each of those ledgers.
            For Each Ledger_Checked In Chk_SelectLedger1.CheckedItems
                ' Ledger is a shared field, so after the loop it still holds the escaped form of
                ' the last checked name. Example: a checked item "R&D 'East'" becomes "R&amp;D
                ' 'East'" after the first check and "R&amp;D East" after the second.
                Ledger = Ledger_Checked.ToString

                ' Each check below runs in turn, so a name is changed for every character in this
                ' list that it contains. The ampersand and angle brackets are escaped because the
                ' name is placed inside XML text in the request. Quotes are dropped because the
                ' name sits inside double quotes in CHILDOF. Accented letters become numeric
                ' character references.
                If Ledger.Contains("&") Then
                    ' The ampersand is escaped first. The ampersands added later by the numeric
                    ' references and by &lt; and &gt; are therefore never escaped a second time
                    ' into &amp;#194; or &amp;lt;.
                    Try
                        Ledger = Ledger.Replace("&", "&amp;")
                    Catch ex As Exception

                    End Try
                End If
                ' Single quotes are removed rather than escaped. A name such as "A'B" is sent as
                ' "AB".
                If Ledger.Contains("'") Then
                    Try
                        Ledger = Ledger.Replace("'", "")
                    Catch ex As Exception

                    End Try
                End If
                ' Double quotes are removed for the same reason. A name such as Say "X" is sent as
                ' Say X.
                If Ledger.Contains("""") Then
                    Try
                        Ledger = Ledger.Replace("""", "")
                    Catch ex As Exception

                    End Try
                End If
                ' Each accented letter is replaced by a reference that holds its decimal code
                ' point. Â has code 194, so it is sent as &#194;, and the request text keeps only
                ' plain characters for these letters.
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
                ' The lowercase letters follow the uppercase ones in the same order. The repair
                ' chain after the request tests the references in this same order.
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
                ' This is the only check with an Else. The Else belongs to the ẑ check alone and
                ' assigns Ledger to itself, so it never changes the name.
                If Ledger.Contains("ẑ") Then
                    Try
                        Ledger = Ledger.Replace("ẑ", "&#7825;")
                    Catch ex As Exception

                    End Try
                Else
                    ' Names without any of the listed characters go into the request unchanged.
                    Ledger = Ledger
                End If
                ' Angle brackets are escaped once, after all the character checks. Example: "A<B>"
                ' becomes "A&lt;B&gt;", and because the ampersand step has already run, these new
                ' ampersands stay as written.
                Ledger = Ledger.Replace("<", "&lt;").Replace(">", "&gt;")

                ' Building the request, calling it and repairing the response all sit inside this
                ' Try. An exception from the request call goes to the catch below, which ends the
                ' whole method and not just this ledger.
                Try
                    ' The request is a collection export of vouchers whose CHILDOF is the selected
                    ' ledger, limited to the month from Month_StartDate to Month_EndDate. Both
                    ' dates and the ledger name are wrapped in double quotes inside the elements.
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>Vouchers of Party</ID></HEADER><BODY><DESC><STATICVARIABLES><EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=""Date"">""" & Month_StartDate & """</SVFROMDATE><SVTODATE TYPE=""Date"">""" & Month_EndDate & """</SVTODATE></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No""><TYPE>VOUCHERS:LEDGER</TYPE><CHILDOF>""" & Ledger & """</CHILDOF><FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"

                    TallyResponse = Nothing
                    ' The request reaches Response_TallyRequest only through the RequestXML field
                    ' set above. If the returned text is Nothing, the Replace calls below raise
                    ' exceptions that their own Try blocks absorb, and the empty check further on
                    ' then ends the run.
                    TallyResponse = Response_TallyRequest()

                    ' Hard core replacement of Special Character in XML file response
                    Try
                        ' Which repair runs depends on the numeric reference now in Ledger. Every
                        ' "?" and every U+FFFD replacement character in the whole response is
                        ' turned into that one accented letter, not just the ones inside the
                        ' ledger name.
                        If Ledger.Contains("&#194;") Then
                            ' Only the first matching reference in this chain is acted on.
                            ' Example: a name that holds both Â and â carries &#194; and &#226;.
                            ' Only the &#194; branch runs, so every "?" in the response becomes Â
                            ' and none becomes â.
                            Try
                                TallyResponse = TallyResponse.Replace("?", "Â")
                            Catch ex As Exception

                            End Try

                            ' U+FFFD is the character a text decoder puts in place of bytes it
                            ' cannot decode. This branch maps it, like "?", to the letter found in
                            ' the ledger name.
                            Try
                                TallyResponse = TallyResponse.Replace("�", "Â")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#264;") Then
                            Try
                                TallyResponse = TallyResponse.Replace("?", "Ĉ")
                            Catch ex As Exception

                            End Try

                            Try
                                TallyResponse = TallyResponse.Replace("�", "Ĉ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#202;") Then
                            Try
                                TallyResponse = TallyResponse.Replace("?", "Ê")
                            Catch ex As Exception

                            End Try

                            Try
                                TallyResponse = TallyResponse.Replace("�", "Ê")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#284;") Then
                            Try
                                TallyResponse = TallyResponse.Replace("?", "Ĝ")
                            Catch ex As Exception

                            End Try

                            Try
                                TallyResponse = TallyResponse.Replace("�", "Ĝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#292;") Then
                            Try
                                TallyResponse = TallyResponse.Replace("?", "Ĥ")
                            Catch ex As Exception

                            End Try

                            Try
                                TallyResponse = TallyResponse.Replace("�", "Ĥ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#206;") Then
                            Try
                                TallyResponse = TallyResponse.Replace("?", "Î")
                            Catch ex As Exception

                            End Try

                            Try
                                TallyResponse = TallyResponse.Replace("�", "Î")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#308;") Then
                            Try
                                TallyResponse = TallyResponse.Replace("?", "Ĵ")
                            Catch ex As Exception

                            End Try

                            Try
                                TallyResponse = TallyResponse.Replace("�", "Ĵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#212;") Then
                            Try
                                TallyResponse = TallyResponse.Replace("?", "Ô")
                            Catch ex As Exception

                            End Try

                            Try
                                TallyResponse = TallyResponse.Replace("�", "Ô")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#348;") Then
                            Try
                                TallyResponse = TallyResponse.Replace("?", "Ŝ")
                            Catch ex As Exception

                            End Try

                            Try
                                TallyResponse = TallyResponse.Replace("�", "Ŝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#219;") Then
                            Try
                                TallyResponse = TallyResponse.Replace("?", "Û")
                            Catch ex As Exception

                            End Try

                            Try
                                TallyResponse = TallyResponse.Replace("�", "Û")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#372;") Then
                            Try
                                TallyResponse = TallyResponse.Replace("?", "Ŵ")
                            Catch ex As Exception

                            End Try

                            Try
                                TallyResponse = TallyResponse.Replace("�", "Ŵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#374;") Then
                            Try
                                TallyResponse = TallyResponse.Replace("?", "Ŷ")
                            Catch ex As Exception

                            End Try

                            Try
                                TallyResponse = TallyResponse.Replace("�", "Ŷ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#7824;") Then
                            Try
                                TallyResponse = TallyResponse.Replace("?", "Ẑ")
                            Catch ex As Exception

                            End Try

                            Try
                                TallyResponse = TallyResponse.Replace("�", "Ẑ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#226;") Then
                            ' The lowercase branches are reached only when none of the uppercase
                            ' references matched.
                            Try
                                TallyResponse = TallyResponse.Replace("?", "â")
                            Catch ex As Exception

                            End Try

                            Try
                                TallyResponse = TallyResponse.Replace("�", "â")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#265;") Then
                            Try
                                TallyResponse = TallyResponse.Replace("?", "ĉ")
                            Catch ex As Exception

                            End Try

                            Try
                                TallyResponse = TallyResponse.Replace("�", "ĉ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#234;") Then
                            Try
                                TallyResponse = TallyResponse.Replace("?", "ê")
                            Catch ex As Exception

                            End Try

                            Try
                                TallyResponse = TallyResponse.Replace("�", "ê")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#285;") Then
                            Try
                                TallyResponse = TallyResponse.Replace("?", "ĝ")
                            Catch ex As Exception

                            End Try

                            Try
                                TallyResponse = TallyResponse.Replace("�", "ĝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#293;") Then
                            Try
                                TallyResponse = TallyResponse.Replace("?", "ĥ")
                            Catch ex As Exception

                            End Try

                            Try
                                TallyResponse = TallyResponse.Replace("�", "ĥ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#238;") Then
                            Try
                                TallyResponse = TallyResponse.Replace("?", "î")
                            Catch ex As Exception

                            End Try

                            Try
                                TallyResponse = TallyResponse.Replace("�", "î")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#309;") Then
                            Try
                                TallyResponse = TallyResponse.Replace("?", "ĵ")
                            Catch ex As Exception

                            End Try

                            Try
                                TallyResponse = TallyResponse.Replace("�", "ĵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#244;") Then
                            Try
                                TallyResponse = TallyResponse.Replace("?", "ô")
                            Catch ex As Exception

                            End Try

                            Try
                                TallyResponse = TallyResponse.Replace("�", "ô")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#349;") Then
                            Try
                                TallyResponse = TallyResponse.Replace("?", "ŝ")
                            Catch ex As Exception

                            End Try

                            Try
                                TallyResponse = TallyResponse.Replace("�", "ŝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#251;") Then
                            Try
                                TallyResponse = TallyResponse.Replace("?", "û")
                            Catch ex As Exception

                            End Try

                            Try
                                TallyResponse = TallyResponse.Replace("�", "û")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#373;") Then
                            Try
                                TallyResponse = TallyResponse.Replace("?", "ŵ")
                            Catch ex As Exception

                            End Try

                            Try
                                TallyResponse = TallyResponse.Replace("�", "ŵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#375;") Then
                            Try
                                TallyResponse = TallyResponse.Replace("?", "ŷ")
                            Catch ex As Exception

                            End Try

                            Try
                                TallyResponse = TallyResponse.Replace("�", "ŷ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#7825;") Then
                            Try
                                TallyResponse = TallyResponse.Replace("?", "ẑ")
                            Catch ex As Exception

                            End Try

                            Try
                                TallyResponse = TallyResponse.Replace("�", "ẑ")
                            Catch ex As Exception

                            End Try
                        Else
                            ' With no accented letter in the name, every "?" in the response is
                            ' removed, including any inside narrations or party names.
                            TallyResponse = TallyResponse.Replace("?", "")
                        End If
                    Catch ex As Exception

                    End Try
                    ' Hard core replacement of Special Character in XML file response - Ends Here

                    Try
                        ' HttpReplace takes no arguments and any failure in it is ignored, so the
                        ' response goes on to the cleanup below whether or not the call finished.
                        HttpReplace()
                    Catch ex As Exception

                    End Try

                Catch ex As Exception
                    ' A connection failure stops the run for all remaining ledgers after showing
                    ' the message.
                    EndProgressBar()
                    MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

                    ' Only screen updating is switched back on here. The Exit Sub that follows
                    ' skips the sheet building and the outer catch, and no further ledgers are
                    ' requested.
                    xlApp.ScreenUpdating = True
                    Exit Sub
                End Try

                Try
                    ' This second call sits outside the Try that guards the request, and its own
                    ' catch ignores any failure, so a problem here does not end the run the way a
                    ' connection error does.
                    HttpReplace()
                Catch ex As Exception

                End Try


                EndProgressBar()
                ' The message shows Ledger in its escaped form, for example "R&amp;D East" rather
                ' than the name as it was checked.
                processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")

                ' Comparing a String with Nothing is also true for an empty string, so an empty
                ' response ends the whole run, including any ledgers not yet processed.
                If TallyResponse = Nothing Then
                    EndProgressBar()
                    Exit Sub
                End If

                Try
                    ' Example of the regex below: the text Line1&#13;&#10;Line2 &quot;x&quot;
                    ' becomes Line1Line2 x. Encoded line breaks and quote references disappear
                    ' before the text is parsed.
                    Dim updatedInput As String = TallyResponse
                    ' Encoded CR, LF and quote references are removed before parsing, so
                    ' narrations arrive on one line and without quote marks.
                    Dim crlfRegex As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    Dim result2 As String = crlfRegex.Replace(updatedInput, "")
                    TallyResponse = result2
                Catch ex As Exception

                End Try

                Try
                    ' Character U+0005 is not allowed in XML 1.0, and XmlDocument.Load would
                    ' reject the text while it remained.
                    TallyResponse = TallyResponse.Replace(ChrW(5), " ")
                Catch ex As Exception

                End Try

                Try

                    ' A new XmlDocument is made for each ledger, so the vouchers of earlier
                    ' ledgers are not read again.
                    Dim xmlDoc = New XmlDocument()

                    ' If the string does not parse, the response is passed to GetNewXMLFile and
                    ' the document is read from test_Db.XML instead. That file is deleted once the
                    ' sheet is built.
                    Try
                        ' Loading from a StringReader parses the string as it is, and no file is
                        ' involved on this path.
                        xmlDoc.Load(New StringReader(TallyResponse))
                    Catch ex As Exception

                        ' GetNewXMLFile receives the text that failed to parse. If loading the
                        ' file then fails too, the exception goes to the catch at the end of this
                        ' ledger's Try, which shows it and moves on to the next ledger.
                        GetNewXMLFile(TallyResponse)

                        xmlDoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")

                    End Try


                    Dim Status As String
                    Dim Status1 As String
                    Dim xtrVchTyp As String
                    Dim xtrPrtyName As String


                    ' Assign All Specific 'VOUCHER' XML Node to Nodelist
                    Dim nodeList = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")

                    ' Loop Each 'VOUCHER' Node one by one
                    For Each node As XmlNode In nodeList
                        ' First Mandatorily add both Ledger and Amount
                        Dim xtrDate As String = ""
                        Dim xtrVchNo As String = ""
                        Dim xtrNarr As String = ""
                        Dim xtrPrtyLdgName As String = ""
                        ' Type and party name are declared outside the voucher loop. They are
                        ' reset here so a voucher with a missing element does not inherit the
                        ' previous voucher's values.
                        xtrVchTyp = ""
                        xtrPrtyName = ""

                        Dim xtrNarration As String = Nothing
                        ' xtrDteForm stays Nothing when DATE is empty, and that Nothing is what
                        ' the date cell receives.
                        Dim xtrDteForm As String = Nothing

                        ' If ISOPTIONAL cannot be read, the voucher is treated as not optional.
                        Dim xtrIsOptional As String = "NO"
                        ' DATE and VOUCHERTYPENAME are read before the purchase filter.
                        ' SelectSingleNode returns Nothing for a missing element, so reading
                        ' InnerText then raises and this Try ends early. In that case the filter,
                        ' the number and the optional flag are skipped, and the voucher is kept
                        ' with whatever fields were read.
                        Try
                            xtrDate = node.SelectSingleNode("DATE").InnerText
                            xtrVchTyp = node.SelectSingleNode("VOUCHERTYPENAME").InnerText

                            'Apply Filter only for Purchase
                            Try
                                ' Example: "Purchase", "Purchase Import" and "Debit purchase" all
                                ' contain "purchase" after LCase and are kept. "Journal" does not
                                ' contain it and is skipped.
                                Status = LCase(xtrVchTyp)
                                ' The voucher type must contain "purchase" in any case. Other
                                ' vouchers skip straight to NxtVch and add no row.
                                If Not Status.Contains("purchase") Then
                                    ' GoTo leaves the nested Try blocks and jumps to the label
                                    ' just before Next. The voucher adds no row, and none of its
                                    ' other elements are read.
                                    GoTo NxtVch
                                End If
                            Catch ex As Exception

                            End Try

                            ' A missing VOUCHERNUMBER raises here, leaving the number empty and
                            ' skipping the optional check for this voucher.
                            xtrVchNo = node.SelectSingleNode("VOUCHERNUMBER").InnerText

                            xtrIsOptional = node.SelectSingleNode("ISOPTIONAL").InnerText

                            Status1 = LCase(xtrIsOptional)
                            ' Optional vouchers are kept but marked by prefixing the voucher
                            ' number.
                            If Status1 = LCase("Yes") Then
                                ' Example: an optional voucher numbered 15 is shown as "(Optional)
                                ' 15". The prefix is part of the value in column D, so it also
                                ' takes part in the later sort on that column.
                                xtrVchNo = "(Optional) " & xtrVchNo
                            End If
                        Catch ex As Exception

                        End Try

                        Try
                            ' A missing PARTYNAME leaves the party cell empty, and the voucher is
                            ' still kept.
                            xtrPrtyName = node.SelectSingleNode("PARTYNAME").InnerText
                        Catch ex As Exception

                        End Try

                        Try
                            ' A missing NARRATION leaves the narration empty. Narration is written
                            ' only to the first row of the voucher.
                            xtrNarr = node.SelectSingleNode("NARRATION").InnerText
                            xtrNarr = xtrNarr.Replace("&#13;&#10;", "")
                        Catch ex As Exception

                        End Try

                        Try

                            ' DATE is read as yyyyMMdd: characters 7–8 give the day, 5–6 the month
                            ' and 1–4 the year. The CDate result is overwritten, and the catch
                            ' builds the same text, so an invalid date still gets formatted the
                            ' same way.
                            If xtrDate Is Nothing Or xtrDate = "" Then
                            Else
                                xtrDteForm = CStr(CDate(xtrDate.Substring(6, 2) & "/" & xtrDate.Substring(4, 2) _
                                                        & "/" & xtrDate.Substring(0, 4)))

                                ' The date is split by position. The characters from index 6 give
                                ' the day, those from index 4 the two-digit month passed to
                                ' getMonthName, and those from index 0 the four-digit year, joined
                                ' with single spaces.
                                xtrDteForm = xtrDate.Substring(6, 2) & " " & getMonthName(xtrDate.Substring(4, 2)) & " " & xtrDate.Substring(0, 4)

                            End If

                        Catch ex As Exception
                            ' The catch repeats the same formatting without CDate, so DATE must
                            ' still be at least eight characters long. A shorter value raises
                            ' here, outside any inner Try, and the ledger's handler shows the
                            ' message and stops reading that ledger's remaining vouchers.
                            xtrDteForm = xtrDate.Substring(6, 2) & " " & getMonthName(xtrDate.Substring(4, 2)) & " " & xtrDate.Substring(0, 4)
                        End Try

                        ' Each voucher adds one row first; ledger name and amount are filled in by
                        ' whichever entry list is read first.
                        DGV_DisplayExt.Rows.Add()
                        ' The row just added is always the last one, so RowCount - 1 addresses it.
                        ' Column 0 holds the date, 2 the type, 3 the number, 6 the party and 7 the
                        ' narration; columns 1, 4 and 5 are left for the entry data.
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = xtrDteForm
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = xtrVchTyp
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = xtrVchNo
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(6).Value = xtrPrtyName
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(7).Value = xtrNarr

                        ' Entries are read from three places in a fixed order: LEDGERENTRIES.LIST,
                        ' then ALLLEDGERENTRIES.LIST, then the accounting allocations inside
                        ' inventory entries. Example: one LEDGERENTRIES entry and two
                        ' ALLLEDGERENTRIES entries give three rows in all, the first of which
                        ' already existed.
                        Dim nodeLedList = node.SelectNodes("LEDGERENTRIES.LIST")

                        ' Count is shared by LEDGERENTRIES.LIST, ALLLEDGERENTRIES.LIST and the
                        ' inventory accounting allocations, and it is never reset between them.
                        ' Only the first entry found across all three lists fills the row already
                        ' added for the voucher. Every later entry gets a new row that repeats
                        ' date, type, number and party. Narration appears only on the first row.
                        Dim Count As Integer = 0
                        For Each nodeLed As XmlNode In nodeLedList
                            ' First Mandatorily add both Ledger and Amount

                            If Count = 0 Then
                                ' For the First Entry of each Ledger
                                Dim xtrLedName As String = ""
                                Dim xtrAmount As String = ""

                                Try
                                    ' LEDGERNAME is read before AMOUNT. If LEDGERNAME is missing,
                                    ' both stay empty, and the row still gets an empty ledger cell
                                    ' and an empty amount in column 5.
                                    xtrLedName = nodeLed.SelectSingleNode("LEDGERNAME").InnerText
                                    xtrAmount = nodeLed.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try

                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = xtrLedName
                                ' A negative amount goes to column 4 without its sign and any
                                ' other amount goes to column 5. When the text has "=", only the
                                ' part after the first "=" is kept, with the rupee prefix removed.
                                If xtrAmount.Contains("-") Then
                                    ' The sign test looks at the whole text, including anything
                                    ' before "=". Example: "-1200.00" has no "=", so column 4 gets
                                    ' "1200.00". A text ending "= -₹ 1,200.50" keeps " -₹
                                    ' 1,200.50", loses "-₹ ", and column 4 gets " 1,200.50", which
                                    ' the cleanup pass later turns into "1200.50".
                                    If xtrAmount.Contains("=") Then
                                        Dim xtrAmountArr As String() = Nothing
                                        xtrAmountArr = xtrAmount.Split("=")

                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = xtrAmountArr(1).Replace("-₹ ", "")

                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = xtrAmount.Replace("-", "")
                                    End If
                                Else

                                    ' Amounts without a minus sign that contain "=" drop the
                                    ' sequence of space, rupee sign and space. Any other text goes
                                    ' to column 5 unchanged and is cleaned in the later pass.
                                    If xtrAmount.Contains("=") Then
                                        Dim xtrAmountArr As String() = Nothing
                                        xtrAmountArr = xtrAmount.Split("=")

                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = xtrAmountArr(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = xtrAmount
                                    End If

                                End If

                            Else
                                ' From - Second Entry of each Ledger onwards
                                ' Adding Rows for each Individual Entry of specific Ledger

                                DGV_DisplayExt.Rows.Add()
                                ' Rows after the first repeat the voucher's date, type, number and
                                ' party, so each row still shows its voucher after the sheet is
                                ' sorted. The narration cell is left empty on these rows.
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = xtrDteForm
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = xtrVchTyp
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = xtrVchNo
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(6).Value = xtrPrtyName

                                Dim xtrLedName As String = ""
                                Dim xtrAmount As String = ""

                                Try
                                    xtrLedName = nodeLed.SelectSingleNode("LEDGERNAME").InnerText
                                    xtrAmount = nodeLed.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try

                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = xtrLedName

                                ' This is the same amount split as for the first entry, applied to
                                ' the row that was just added.
                                If xtrAmount.Contains("-") Then
                                    If xtrAmount.Contains("=") Then
                                        Dim xtrAmountArr As String() = Nothing
                                        xtrAmountArr = xtrAmount.Split("=")

                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = xtrAmountArr(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = xtrAmount.Replace("-", "")
                                    End If
                                Else

                                    If xtrAmount.Contains("=") Then
                                        Dim xtrAmountArr As String() = Nothing
                                        xtrAmountArr = xtrAmount.Split("=")

                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = xtrAmountArr(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = xtrAmount
                                    End If
                                End If
                            End If
                            ' Count goes up after every entry, whether or not its fields could be
                            ' read. That way only the very first entry across all three lists uses
                            ' the voucher's original row.
                            Count = Count + 1
                        Next


                        '1st 'ALLLEDGERENTRIES.LIST' Execute
                        Try
                            ' A voucher with no ALLLEDGERENTRIES.LIST gives an empty node list,
                            ' and nothing happens here. An exception inside this block drops the
                            ' remaining entries of this list, but the voucher goes on to the
                            ' inventory allocations.
                            Dim nodeAllLedList = node.SelectNodes("ALLLEDGERENTRIES.LIST")

                            For Each nodeAllLed As XmlNode In nodeAllLedList
                                ' First Mandatorily add both Ledger and Amount

                                If Count = 0 Then
                                    ' For the First Entry of each Ledger
                                    Dim xtrLedName As String = ""
                                    Dim xtrAmount As String = ""

                                    Try
                                        xtrLedName = nodeAllLed.SelectSingleNode("LEDGERNAME").InnerText
                                        xtrAmount = nodeAllLed.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try

                                    ' This branch is reached only when LEDGERENTRIES.LIST produced
                                    ' no entries, so the voucher's original row still has no
                                    ' ledger or amount.
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = xtrLedName
                                    If xtrAmount.Contains("-") Then
                                        If xtrAmount.Contains("=") Then
                                            Dim xtrAmountArr As String() = Nothing
                                            xtrAmountArr = xtrAmount.Split("=")

                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = xtrAmountArr(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = xtrAmount.Replace("-", "")
                                        End If
                                    Else

                                        If xtrAmount.Contains("=") Then
                                            Dim xtrAmountArr As String() = Nothing
                                            xtrAmountArr = xtrAmount.Split("=")

                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = xtrAmountArr(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = xtrAmount
                                        End If
                                    End If
                                Else
                                    ' From - Second Entry of each Ledger onwards
                                    ' Adding Rows for each Individual Entry of specific Ledger

                                    DGV_DisplayExt.Rows.Add()
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = xtrDteForm
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = xtrVchTyp
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = xtrVchNo
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(6).Value = xtrPrtyName

                                    Dim xtrLedName As String = ""
                                    Dim xtrAmount As String = ""

                                    Try
                                        xtrLedName = nodeAllLed.SelectSingleNode("LEDGERNAME").InnerText
                                        xtrAmount = nodeAllLed.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try

                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = xtrLedName

                                    If xtrAmount.Contains("-") Then
                                        If xtrAmount.Contains("=") Then
                                            Dim xtrAmountArr As String() = Nothing
                                            xtrAmountArr = xtrAmount.Split("=")

                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = xtrAmountArr(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = xtrAmount.Replace("-", "")
                                        End If
                                    Else

                                        If xtrAmount.Contains("=") Then
                                            Dim xtrAmountArr As String() = Nothing
                                            xtrAmountArr = xtrAmount.Split("=")

                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = xtrAmountArr(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = xtrAmount
                                        End If

                                    End If
                                End If


                                Count = Count + 1
                            Next
                        Catch ex As Exception

                        End Try

                        '2nd 'INVENTORY ALLOCATIONS Execute
                        Try
                            ' The path selects the ACCOUNTINGALLOCATIONS.LIST elements nested
                            ' under each ALLINVENTORYENTRIES.LIST. The allocations of every
                            ' inventory line are therefore taken one after another in document
                            ' order.
                            Dim nodeAllInvntryList = node.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")


                            For Each nodeAllInv As XmlNode In nodeAllInvntryList
                                ' First Mandatorily add both Ledger and Amount

                                If Count = 0 Then
                                    ' For the First Entry of each Ledger
                                    Dim xtrLedName As String = ""
                                    Dim xtrAmount As String = ""

                                    Try
                                        xtrLedName = nodeAllInv.SelectSingleNode("LEDGERNAME").InnerText
                                        xtrAmount = nodeAllInv.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try

                                    ' This branch fills the original row only when neither of the
                                    ' two earlier lists produced an entry.
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = xtrLedName
                                    If xtrAmount.Contains("-") Then
                                        If xtrAmount.Contains("=") Then
                                            Dim xtrAmountArr As String() = Nothing
                                            xtrAmountArr = xtrAmount.Split("=")

                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = xtrAmountArr(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = xtrAmount.Replace("-", "")
                                        End If
                                    Else

                                        If xtrAmount.Contains("=") Then
                                            Dim xtrAmountArr As String() = Nothing
                                            xtrAmountArr = xtrAmount.Split("=")

                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = xtrAmountArr(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = xtrAmount
                                        End If
                                    End If
                                Else
                                    ' From - Second Entry of each Ledger onwards
                                    ' Adding Rows for each Individual Entry of specific Ledger

                                    DGV_DisplayExt.Rows.Add()
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = xtrDteForm
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = xtrVchTyp
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = xtrVchNo
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(6).Value = xtrPrtyName

                                    Dim xtrLedName As String = ""
                                    Dim xtrAmount As String = ""

                                    Try
                                        xtrLedName = nodeAllInv.SelectSingleNode("LEDGERNAME").InnerText
                                        xtrAmount = nodeAllInv.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try

                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = xtrLedName

                                    If xtrAmount.Contains("-") Then
                                        If xtrAmount.Contains("=") Then
                                            Dim xtrAmountArr As String() = Nothing
                                            xtrAmountArr = xtrAmount.Split("=")

                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = xtrAmountArr(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = xtrAmount.Replace("-", "")
                                        End If
                                    Else

                                        If xtrAmount.Contains("=") Then
                                            Dim xtrAmountArr As String() = Nothing
                                            xtrAmountArr = xtrAmount.Split("=")

                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = xtrAmountArr(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = xtrAmount
                                        End If

                                    End If
                                End If


                                Count = Count + 1
                            Next
                        Catch ex As Exception

                        End Try
' Non-purchase vouchers jump to this label. It sits just before Next, so the loop carries on with
' the following voucher.
NxtVch:
                    Next
                Catch ex As Exception
                    ' A failure while parsing or reading one ledger's vouchers shows the message,
                    ' keeps the rows already added and goes on to the next checked ledger.
                    EndProgressBar()
                    MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End Try

            Next

            ' Parent and primary group are fetched only when one of the two options is ticked. Any
            ' ODBC failure leaves both columns empty and is reported.
            If Chk_MW_Trans_Parent.Checked = True Or Chk_MW_Trans_PriGrp.Checked = True Then
                '//Primary Group Matching and  Replacing
                Try
                    ' The connection is first created without a connection string and is replaced
                    ' below according to process bitness. If neither size branch runs, Open raises
                    ' on the bare connection and the catch reports the error.
                    Dim OdbcConn_123 As New OdbcConnection
                    Dim dataTable_123 As New DataTable
                    Dim odbcAdapter_123 As OdbcDataAdapter
                    Dim stmt_123 As String

                    Try
                        ' The DSN must match the process bitness, because a 32-bit process cannot
                        ' load a 64-bit ODBC driver and the reverse is also true.
                        If IntPtr.Size = 4 Then
                            OdbcConn_123 = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                        ElseIf IntPtr.Size = 8 Then
                            OdbcConn_123 = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                        End If
                    Catch ex As Exception

                    End Try

                    stmt_123 = ""
                    ' The query returns every ledger's name, parent and primary group as table
                    ' columns 0, 1 and 2. The matching loop below reads them in that order.
                    stmt_123 = "Select $Name,$Parent,$_PrimaryGroup from ListofAllLedgers"

                    OdbcConn_123.Open()

                    odbcAdapter_123 = New OdbcDataAdapter(stmt_123, OdbcConn_123)

                    Try
                        ' Finally closes the connection whether Fill succeeds or raises. An error
                        ' raised here still reaches the catch and its message box.
                        odbcAdapter_123.Fill(dataTable_123)
                    Finally
                        OdbcConn_123.Close()
                    End Try


                    ' Grid ledger names are matched to Tally ledger names without regard to case.
                    ' Column 8 receives the parent and column 9 the primary group. If several rows
                    ' carry the same name, the last one wins. Rows with no match keep these cells
                    ' empty.
                    For Each x2 In dataTable_123.Rows
                        ' Every table row is compared with every grid row. Example: 500 ledgers
                        ' and 2,000 grid rows make 1,000,000 comparisons.
                        For outrLoop = 0 To DGV_DisplayExt.RowCount - 1
                            ' Cell 1 holds the entry's own ledger name, not the checked ledger.
                            ' Each entry row therefore gets the parent and primary group of the
                            ' ledger on that row.
                            If LCase(x2(0)) = LCase(DGV_DisplayExt.Rows(outrLoop).Cells(1).Value) Then
                                DGV_DisplayExt.Rows(outrLoop).Cells(8).Value = x2(1)
                                DGV_DisplayExt.Rows(outrLoop).Cells(9).Value = x2(2)
                            End If
                        Next


                    Next

                Catch ex As Exception
                    EndProgressBar()
                    MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End Try
            End If

            Try
                ' This is a second cleanup pass after all rows exist. Amount cells keep only
                ' digits and the decimal point, so grouping commas, currency signs and spaces are
                ' removed. For example, "-₹ 1,200.50" ends as "1200.50". The sign is gone, so the
                ' column alone shows direction.
                For VarOuter = 0 To DGV_DisplayExt.Rows.Count - 1


                    ' Cell 4 is Nothing on rows whose amount went to column 5, so those rows skip
                    ' this part.
                    If DGV_DisplayExt.Rows(VarOuter).Cells(4).Value Is Nothing Then
                    Else
                        ' Minus signs are removed here first; the character filter below would
                        ' drop them anyway.
                        DGV_DisplayExt.Rows(VarOuter).Cells(4).Value = DGV_DisplayExt.Rows(VarOuter).Cells(4).Value.ToString.Replace("-", "")
                        Dim VarChk As String = DGV_DisplayExt.Rows(VarOuter).Cells(4).Value
                        ' In Visual Basic an empty string compares equal to Nothing, so empty
                        ' amounts take this path and are written back empty.
                        If VarChk <> Nothing Then
                            ' For Each reads the string as it was when the loop started, so
                            ' reassigning VarChk inside the loop is allowed. Replace removes every
                            ' copy of the character at once.
                            For Each CharX In VarChk
                                ' Case "0"c To "9"c tests a range of characters. Only digits and
                                ' "." fall into the empty first case and are kept, and every other
                                ' character is removed.
                                Select Case CharX
                                    Case "0"c To "9"c, "."c
                                    Case Else
                                        VarChk = VarChk.Replace(CharX, String.Empty)
                                End Select
                            Next
                        Else
                            GoTo SkipHere
                        End If

SkipHere:
                        DGV_DisplayExt.Rows(VarOuter).Cells(4).Value = VarChk
                    End If

                    ' Column 5 gets the same filter without the separate minus step. A "-" would
                    ' still be removed as a character that is not a digit.
                    If DGV_DisplayExt.Rows(VarOuter).Cells(5).Value Is Nothing Then
                    Else
                        Dim VarChk As String = DGV_DisplayExt.Rows(VarOuter).Cells(5).Value

                        If VarChk <> Nothing Then
                            For Each CharX In VarChk
                                Select Case CharX
                                    Case "0"c To "9"c, "."c
                                    Case Else
                                        VarChk = VarChk.Replace(CharX, String.Empty)
                                End Select
                            Next
                        Else
                            GoTo SkipHere1
                        End If

SkipHere1:
                        DGV_DisplayExt.Rows(VarOuter).Cells(5).Value = VarChk
                    End If
                Next
            Catch ex As Exception

            End Try

            ' This alignment applies only to the grid on screen. The sheet is aligned separately
            ' after the paste.
            DGV_DisplayExt.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_DisplayExt.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight


            ' The sheet name depends on the month and on the details or summary choice. If
            ' MonthName matches none of these values, GFName keeps whatever value it already had.
            If MonthName = "AllVch_April" Then
                ' Example: MonthName "AllVch_August" with Details checked gives GFName
                ' "PurcReg_Det_Aug". If neither option button is checked, the matching branch
                ' leaves GFName unchanged.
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
                ' From August to February the month part of the name is abbreviated. April, May,
                ' June, July and March keep their full names.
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

            ' With no rows, a sheet still gets added and named so every selected month has a
            ' sheet. It holds only "No Records Found".
            If DGV_DisplayExt.RowCount = 0 Then
                ' The new sheet is placed right after the active sheet and becomes the active
                ' sheet itself.
                xlApp.ActiveWorkbook.Worksheets.Add(After:=xlApp.ActiveWorkbook.Sheets(xlApp.ActiveSheet.Name))
                Dim sheet_Name_1 As String = GFName
                Try
                    ' The requested name goes through ListOfSheetNames first. If that call or the
                    ' rename raises, the sheet keeps the name Excel gave it and is not recorded in
                    ' Ary_SelectedMonthNames.
                    Dim sheet_Name As String = ListOfSheetNames(sheet_Name_1)
                    xlApp.ActiveSheet.Name = sheet_Name
                    Ary_SelectedMonthNames.Add(sheet_Name)
                Catch ex As Exception

                End Try
                Try
                    ' The entire sheet is cleared before the message is written.
                    xlApp.ActiveSheet.Range("A1:XFD1048576").Select
                    xlApp.Selection.ClearContents
                    xlApp.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    xlApp.ActiveSheet.Columns.Autofit
                    xlApp.ActiveSheet.Range("A1").Select
                Catch ex As Exception

                End Try
                EndProgressBar()
                ' Returning here skips the paste, sort and column steps. It also skips the
                ' deletion of test_Db.XML and the header formatting at the end of the method.
                Exit Sub
            End If


            Dim wb_Excel_Sheet As Object
            ' The returned sheet is stored in wb_Excel_Sheet, but later steps address it as the
            ' active sheet or look it up by its name.
            wb_Excel_Sheet = xlApp.ActiveWorkbook.Worksheets.Add(After:=xlApp.ActiveWorkbook.Sheets(xlApp.ActiveSheet.Name))

            Dim sheetNameOutput1 As String = GFName

            Try
                ' The naming rule is the same as on the empty path. xActiveSheet further down
                ' reads whatever name the sheet ends up with.
                Dim sheetName As String = ListOfSheetNames(sheetNameOutput1)

                xlApp.ActiveSheet.Name = sheetName
                Ary_SelectedMonthNames.Add(sheetName)
            Catch ex As Exception

            End Try

            Try
                Delimiters()
            Catch ex As Exception

            End Try
            ' Row 1 gets the grid's header texts in grid order. The column deletion further down
            ' matches on these texts.
            Dim iCol_ As Integer
            For iCol_ = 0 To DGV_DisplayExt.Columns.Count - 1

                ' Excel cells are 1-based, so grid column i goes to sheet column i + 1. Grid
                ' column 0 lands in A and column 9 in J.
                xlApp.ActiveSheet.cells(1, iCol_ + 1).Value = DGV_DisplayExt.Columns(iCol_).HeaderText.ToString

            Next

            Dim xl_Val_ = xlApp.ActiveSheet
            Dim missingArg As Object = System.Reflection.Missing.Value

            xl_Val_.Range("A1", missingArg).EntireRow.Font.Bold = True


            ' The grid body is moved to Excel through the clipboard without headers, so row 1
            ' holds the separately written header texts and the data starts at A2. This replaces
            ' whatever the user had on the clipboard.
            DGV_DisplayExt.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            ' GetClipboardContent returns only the selected cells, so the whole grid is selected
            ' first. RowCount is at least one here, because the empty case has already returned.
            DGV_DisplayExt.SelectAll()

            ' The Unicode text form separates cells with tabs and rows with line breaks, and Excel
            ' splits it into columns and rows when it is pasted.
            Dim clipboardValue As String = TryCast(DGV_DisplayExt.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
            Clipboard.SetText(clipboardValue, TextDataFormat.UnicodeText)

            Dim xlSht_Pur_Dtl_Chk = Globals.ThisAddIn.Application.ActiveSheet
            xlSht_Pur_Dtl_Chk.Range("A2").Select

            ' Pasting at A2 keeps row 1 for the headers written above, and the grid's columns line
            ' up under them from A onward.
            xlSht_Pur_Dtl_Chk.Paste()

            releaseObject1(xl_Val_)

            xlApp.ActiveSheet.Tab.ColorIndex = 33
            xlApp.ActiveSheet.columns.autofit

            xlApp.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop ' set the vertical alignment to top
            xlApp.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft ' set the horizontal alignment to left

            xlApp.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

            ' Selecting row 2 before setting FreezePanes freezes only the header row above it.
            xlApp.ActiveSheet.Rows(2).Select()
            xlApp.ActiveSheet.Application.ActiveWindow.FreezePanes = True


            xlApp.ActiveSheet.cells(1, 1).select()
            xlApp.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            xlApp.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            xlApp.ActiveSheet.cells(1, 1).entirerow.font.bold = True
            xlApp.ActiveSheet.columns.autofit

            ' Any column wider than 80 after autofit is capped at 80 and set to wrap text.
            For k As Integer = 0 To xlApp.ActiveSheet.UsedRange.Columns.Count - 1
                ' The used range begins at A1, where the headers were written, so k + 1 walks the
                ' used columns from A to the right.
                xlApp.ActiveSheet.cells(1, k + 1).entirecolumn.select()
                If xlApp.Selection.ColumnWidth > 80 Then
                    xlApp.Selection.ColumnWidth = 80
                    xlApp.ActiveSheet.cells(1, k + 1).entirecolumn.WrapText = True
                End If
                xlApp.ActiveSheet.cells(1, k + 1).select
            Next

            Try
                ' Selecting A2 and expanding to its whole column right-aligns column A, replacing
                ' the left alignment set just before. Columns D, E and F are then right-aligned
                ' the same way.
                xlApp.ActiveSheet.Range("A2").Select
                xlApp.Selection.entirecolumn.select
                xlApp.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                xlApp.Cells(1, 4).entirecolumn.select
                xlApp.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                xlApp.Cells(1, 5).entirecolumn.select
                xlApp.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                xlApp.Cells(1, 6).entirecolumn.select
                xlApp.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                xlApp.Cells(1, 1).select
            Catch ex As Exception

            End Try

            '3. Amount column columns selection and number formatting
            Try
                ' Columns E and F hold the two amount columns written from grid cells 4 and 5.
                xlApp.ActiveSheet.Columns("E:F").EntireColumn.Select
                ' The built-in Comma style applies thousands grouping and two decimals to numeric
                ' cells in these two columns.
                xlApp.Selection.Style = "Comma"

            Catch ex As Exception

            End Try

            Dim xRowLastValue As Integer
            Dim xActiveSheet As String

            ' The last row is taken from the used range before any rows are deleted for the
            ' summary view.
            xRowLastValue = xlApp.ActiveSheet.UsedRange.Rows.Count
            ' The used range begins at row 1, so its row count equals the number of the last data
            ' row. The sheet name is saved so the sort below can find the sheet in Worksheets by
            ' name.
            xActiveSheet = xlApp.ActiveSheet.Name

            Try

                ' The range reaches column J when parent or primary group columns were filled, and
                ' column H otherwise. It must match the SetRange below.
                If Chk_MW_Trans_Parent.Checked = True Or Chk_MW_Trans_PriGrp.Checked = True Then
                    xlApp.ActiveSheet.Range("A1:J" & CStr(xRowLastValue) & "").Select
                Else
                    xlApp.ActiveSheet.Range("A1:H" & CStr(xRowLastValue) & "").Select
                End If

                ' Activating A2 inside the selection places the active cell in the data, just
                ' below the header row.
                xlApp.ActiveSheet.Range("A2").Activate()

                ' The Sort object belongs to the sheet, so its old fields are cleared before the
                ' six new keys are added.
                xlApp.ActiveWorkbook.Worksheets(xActiveSheet).Sort.SortFields.Clear()
                ' The sort keys are columns A through F, all ascending, applied in this order.
                xlApp.ActiveWorkbook.Worksheets(xActiveSheet).Sort.SortFields _
                                            .Add(Key:=xlApp.ActiveSheet.Range("A2:A" & CStr(xRowLastValue) & ""), SortOn:=xlSortOn.xlSortOnValues, Order _
                                            :=xlSortOrder.xlAscending, DataOption:=xlSortDataOption.xlSortNormal)

                xlApp.ActiveWorkbook.Worksheets(xActiveSheet).Sort.SortFields _
                                            .Add(Key:=xlApp.ActiveSheet.Range("B2:B" & CStr(xRowLastValue) & ""), SortOn:=xlSortOn.xlSortOnValues, Order _
                                            :=xlSortOrder.xlAscending, DataOption:=xlSortDataOption.xlSortNormal)

                xlApp.ActiveWorkbook.Worksheets(xActiveSheet).Sort.SortFields _
                                            .Add(Key:=xlApp.ActiveSheet.Range("C2:C" & CStr(xRowLastValue) & ""), SortOn:=xlSortOn.xlSortOnValues, Order _
                                            :=xlSortOrder.xlAscending, DataOption:=xlSortDataOption.xlSortNormal)

                xlApp.ActiveWorkbook.Worksheets(xActiveSheet).Sort.SortFields _
                                            .Add(Key:=xlApp.ActiveSheet.Range("D2:D" & CStr(xRowLastValue) & ""), SortOn:=xlSortOn.xlSortOnValues, Order _
                                            :=xlSortOrder.xlAscending, DataOption:=xlSortDataOption.xlSortNormal)

                xlApp.ActiveWorkbook.Worksheets(xActiveSheet).Sort.SortFields _
                                            .Add(Key:=xlApp.ActiveSheet.Range("E2:E" & CStr(xRowLastValue) & ""), SortOn:=xlSortOn.xlSortOnValues, Order _
                                            :=xlSortOrder.xlAscending, DataOption:=xlSortDataOption.xlSortNormal)
                xlApp.ActiveWorkbook.Worksheets(xActiveSheet).Sort.SortFields _
                                            .Add(Key:=xlApp.ActiveSheet.Range("F2:F" & CStr(xRowLastValue) & ""), SortOn:=xlSortOn.xlSortOnValues, Order _
                                            :=xlSortOrder.xlAscending, DataOption:=xlSortDataOption.xlSortNormal)

                With xlApp.ActiveWorkbook.Worksheets(xActiveSheet).Sort


                    If Chk_MW_Trans_Parent.Checked = True Or Chk_MW_Trans_PriGrp.Checked = True Then
                        .SetRange(xlApp.ActiveSheet.Range("A1:J" & CStr(xRowLastValue) & ""))
                    Else
                        .SetRange(xlApp.ActiveSheet.Range("A1:H" & CStr(xRowLastValue) & ""))
                    End If

                    ' The first row is treated as a header so it stays at the top after sorting.
                    .Header = Excel.XlYesNoGuess.xlYes
                    ' MatchCase False makes text keys compare without regard to case.
                    .MatchCase = False
                    .Orientation = Excel.Constants.xlBoth
                    .SortMethod = Excel.XlSortMethod.xlPinYin
                    .Apply()
                End With

                xlApp.ActiveSheet.Range("A1").Select
            Catch ex As Exception

            End Try

            Try
                ' Details mode deletes no rows, so every entry row stays on the sheet.
                If Rb_MW_Details.Checked = True Then

                ElseIf Rb_MW_Summary.Checked = True Then
                    Try
                        ' Summary mode keeps only rows with a value in column E. SpecialCells
                        ' raises an error when there are no blank cells, and the inner Try absorbs
                        ' it so nothing is deleted.
                        xlApp.ActiveSheet.Columns("E").SpecialCells(Excel.XlCellType.xlCellTypeBlanks).EntireRow.Delete()
                    Catch ex As Exception

                    End Try
                End If
            Catch ex As Exception

            End Try

            Try
                ' The whole sheet is selected before the loop starts, and each deletion then
                ' selects its own column.
                xlApp.ActiveSheet.Cells.Select
                xlApp.ScreenUpdating = False

                ' Columns are checked from right to left because deleting a column shifts every
                ' column to its right one place left. Scanning upward would skip the column that
                ' moves into a deleted slot. The limit of 20 covers the ten grid columns written
                ' to row 1. A header is removed only when its text exactly equals the grid's
                ' header text.
                For is_ChildOf_C = 20 To 1 Step -1

                    ' Each deletion needs its option to be unticked and the exact header text in
                    ' row 1. A column whose option is ticked is never touched.
                    If (Chk_MW_PartyLedgerName.Checked = False) Then
                        If xlApp.ActiveSheet.Cells(1, is_ChildOf_C).Value = "PartyLedgerName" Then
                            xlApp.ActiveSheet.Columns(is_ChildOf_C).Select
                            xlApp.Selection.Delete
                        End If
                    End If

                    ' The Narration column is removed when its option is unticked. Its text was
                    ' written only to the first row of each voucher.
                    If (Chk_MW_Narration.Checked = False) Then
                        If xlApp.ActiveSheet.Cells(1, is_ChildOf_C).Value = "Narration" Then
                            xlApp.ActiveSheet.Columns(is_ChildOf_C).Select
                            xlApp.Selection.Delete
                        End If
                    End If

                    ' The PrimaryGroup and Parent headers come from the grid on every run. Each is
                    ' deleted whenever its own option is unticked, even if the other option caused
                    ' both columns to be filled.
                    If (Chk_MW_Trans_PriGrp.Checked = False) Then
                        If xlApp.ActiveSheet.Cells(1, is_ChildOf_C).Value = "PrimaryGroup" Then
                            xlApp.ActiveSheet.Columns(is_ChildOf_C).Select
                            xlApp.Selection.Delete
                        End If

                    End If

                    If (Chk_MW_Trans_Parent.Checked = False) Then
                        If xlApp.ActiveSheet.Cells(1, is_ChildOf_C).Value = "Parent" Then
                            xlApp.ActiveSheet.Columns(is_ChildOf_C).Select
                            xlApp.Selection.Delete
                        End If
                    End If

                Next

            Catch ex As Exception

            End Try

            xlApp.ActiveSheet.cells(1, 1).select

            EndProgressBar()

            Try
                ' This removes the fallback file written when the response could not be parsed
                ' directly.
                If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    ' The file is removed only when the method reaches this point, after the new
                    ' sheet has been built.
                    System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")

                End If
            Catch ex As Exception

            End Try

            FreezeHeaderRow()
            xlApp.ActiveSheet.cells(1, 1).select

            xlApp.ActiveSheet.Range("A1").Select
            ' AutoFilter with no arguments acts on the region around A1, which is the header row
            ' together with the pasted rows.
            xlApp.Selection.AutoFilter()

        Catch ex As Exception
            ' Display and alert settings are switched back on when anything in the main block
            ' fails.
            xlApp.ScreenUpdating = True
            xlApp.DisplayAlerts = True
        End Try

        ' These header formatting steps run whether or not the main block succeeded.
        EndProgressBar()

        ' These lines run after both the success path and the outer catch. They act on whatever
        ' sheet is active, which is still the original sheet if the failure came before a new
        ' sheet was added.
        xlApp.ActiveSheet.Cells(1, 1).Select
        xlApp.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
        xlApp.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
        xlApp.ActiveSheet.cells(1, 1).entirerow.font.bold = True

    End Sub

End Class
