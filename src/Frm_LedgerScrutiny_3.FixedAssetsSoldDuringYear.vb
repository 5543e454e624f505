' Reads the vouchers of every ledger in Ary_FixedAssetsSoldDuringYearLedgers and builds one
' worksheet that lists their credit entries. For each ledger, the name is escaped into Ledger, a
' request is placed in RequestXML and sent through Response_TallyRequest, and the reply is
' repaired, cleaned and parsed as XML. Each VOUCHER adds one DGV_DisplayExt row per ledger entry,
' with negative amounts in column 4 and all others in column 5, and the grid keeps collecting rows
' across all ledgers. After the loop the amounts are cut down to digits and the grid is pasted
' through the clipboard into a newly added sheet, which is then formatted. EmpRow and an
' AutoFilter then remove rows without a credit, and the debit column is dropped. Every sheet step
' depends on the new sheet staying the active sheet the whole time.
Imports System.Xml
Imports System.IO
Imports System.Data.OleDb
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Core
Imports WINCER_GRD.CustomDataGridView
Imports Microsoft.office.Interop
Imports System.Reflection
Imports WINCER_Tab.CustomTabControl
Imports System.Data.SqlClient
Imports WINCER_PF


Partial Public Class Frm_LedgerScrutiny_3
    Inherits Form

    ''' <summary>
    ''' Fetches each selected ledger's vouchers for the chosen period and lists one grid row per
    ''' ledger entry. It then writes the rows to a new sheet and keeps only rows with a credit,
    ''' under a single Amount column.
    ''' </summary>
    Private Sub FixedAssetsSoldDuringYear()
        ' Screen updating and alerts stay off for all the grid and sheet work that follows.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' Rows.Clear is not allowed on a data-bound DataGridView, so the data source is detached
        ' first.
        DGV_DisplayExt.DataSource = Nothing
        ' Clearing here means the grid holds only this run's rows, which matters because every
        ' later step reads the grid as a whole.
        DGV_DisplayExt.Rows.Clear()
        ' Becomes True once the result sheet exists. The outer Catch uses it to choose between
        ' showing an error and leaving, or going on without a message to EmpRow and the credit
        ' filter on the partly built sheet.
        Dim bSheetAdded As Boolean = False
        ' Errors that no inner Try catches land in the Catch near the end of the method, which
        ' turns screen updating and alerts back on.
        Try
            StartProgressBar1()
            ' Holds the current ledger's response text; every repair, clean-up and parse step
            ' below rewrites this one variable in turn.
            Dim xmlres As String = vbNullString
            ' RequestXML is a field, not a local; it is cleared here, and each ledger then
            ' overwrites it before Response_TallyRequest is called.
            RequestXML = Nothing
            ' Rows for every ledger build up in one grid and are written to one sheet at the end.
            For Each vVendor As Object In Ary_FixedAssetsSoldDuringYearLedgers
                ' Ledger is also a field and is rebuilt from each vendor. All the escaping below
                ' works on this copy, while vVendor keeps the raw name that the read-error message
                ' shows.
                Ledger = vVendor.ToString

                ' Each check below runs in turn, so every listed character found is escaped. The
                ' '&' check runs first, so the '&' of a reference inserted by a later check is not
                ' escaped again. Escaping '&' lets the name sit inside the CHILDOF element.
                If Ledger.Contains("&") Then
                    Try
                        ' Example: 'Plant & Machinery' becomes 'Plant &amp; Machinery'.
                        Ledger = Ledger.Replace("&", "&amp;")
                    Catch ex As Exception
                    End Try

                End If
                If Ledger.Contains("""") Then
                    Try
                        ' The request wraps the name in double quotes inside CHILDOF, so quotes in
                        ' the name are dropped rather than escaped; a name such as 'Car "A"' is
                        ' sent as 'Car A'.
                        Ledger = Ledger.Replace("""", "")
                    Catch ex As Exception
                    End Try
                End If
                If Ledger.Contains("Â") Then
                    ' Accented letters are sent as decimal character references; for example 'â'
                    ' is code point 226 and becomes "&#226;". The response handling below looks
                    ' for these same references in Ledger.
                    Try
                        Ledger = Ledger.Replace("Â", "&#194;")
                    Catch ex As Exception
                    End Try
                End If
                ' Each letter has its own If, so a name holding several different accented letters
                ' gets every one of them turned into a reference. The response repair further
                ' down, by contrast, acts on only one letter.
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
                ' The lowercase letters follow the same scheme, each written as the decimal
                ' reference of its own code point.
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
                ' Runs for every ledger, outside the If chain, and after the '&' step, so the '&'
                ' inside '&lt;' and '&gt;' is not escaped a second time; 'A<B' is sent as
                ' 'A&lt;B'.
                Ledger = Ledger.Replace("<", "&lt;").Replace(">", "&gt;")

                ' Building the request, sending it, repairing the response and the first
                ' HttpReplace all share this Try, so a failure at any of these points reaches the
                ' Catch that stops the run.
                Try
                    ' Dates are sent as day/month/year without zero padding, each wrapped in
                    ' double quotes inside its element. RequestXML holds this text when
                    ' Response_TallyRequest is called.
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>Vouchers of Party</ID></HEADER><BODY><DESC><STATICVARIABLES><EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=""Date"">""" & Dtp_StartDate_Ext.Value.Day & "/" & Dtp_StartDate_Ext.Value.Month & "/" & Dtp_StartDate_Ext.Value.Year & """</SVFROMDATE><SVTODATE TYPE=""Date"">""" & Dtp_EndDate_Ext.Value.Day & "/" & Dtp_EndDate_Ext.Value.Month & "/" & Dtp_EndDate_Ext.Value.Year & """</SVTODATE></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No""><TYPE>VOUCHERS:LEDGER</TYPE><CHILDOF>" & """" & Ledger & """" & "</CHILDOF><FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"

                    ' Cleared before the call so the previous ledger's response can never stand in
                    ' for this one.
                    xmlres = Nothing
                    ' Called with no argument straight after RequestXML is set; the returned text
                    ' is the only result used from it.
                    xmlres = Response_TallyRequest()

                    Try
                        ' The ElseIf chain stops at the first listed reference that Ledger
                        ' contains. That one letter then replaces every '?' and every U+FFFD
                        ' replacement character anywhere in the response, not only inside names.
                        ' Example: a name holding both 'Â' and 'ê' matches the '&#194;' branch
                        ' first, so every '?' becomes 'Â'. When no listed reference is present,
                        ' each '?' is simply removed.
                        If Ledger.Contains("&#194;") Then
                            Try
                                ' '?' is handled before U+FFFD, but both become the same letter,
                                ' so the order does not change the result.
                                xmlres = xmlres.Replace("?", "Â")
                            Catch ex As Exception
                            End Try
                            Try
                                xmlres = xmlres.Replace("�", "Â")
                            Catch ex As Exception
                            End Try

                        ElseIf Ledger.Contains("&#264;") Then
                            Try
                                xmlres = xmlres.Replace("?", "Ĉ")
                            Catch ex As Exception
                            End Try
                            Try
                                xmlres = xmlres.Replace("�", "Ĉ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#202;") Then
                            Try
                                xmlres = xmlres.Replace("?", "Ê")
                            Catch ex As Exception
                            End Try
                            Try
                                xmlres = xmlres.Replace("�", "Ê")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#284;") Then
                            Try
                                xmlres = xmlres.Replace("?", "Ĝ")
                            Catch ex As Exception
                            End Try
                            Try
                                xmlres = xmlres.Replace("�", "Ĝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#292;") Then
                            Try
                                xmlres = xmlres.Replace("?", "Ĥ")
                            Catch ex As Exception
                            End Try
                            Try
                                xmlres = xmlres.Replace("�", "Ĥ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#206;") Then
                            Try
                                xmlres = xmlres.Replace("?", "Î")
                            Catch ex As Exception
                            End Try
                            Try
                                xmlres = xmlres.Replace("�", "Î")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#308;") Then
                            Try
                                xmlres = xmlres.Replace("?", "Ĵ")
                            Catch ex As Exception
                            End Try
                            Try
                                xmlres = xmlres.Replace("�", "Ĵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#212;") Then
                            Try
                                xmlres = xmlres.Replace("?", "Ô")
                            Catch ex As Exception
                            End Try
                            Try
                                xmlres = xmlres.Replace("�", "Ô")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#348;") Then
                            Try
                                xmlres = xmlres.Replace("?", "Ŝ")
                            Catch ex As Exception
                            End Try
                            Try
                                xmlres = xmlres.Replace("�", "Ŝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#219;") Then
                            Try
                                xmlres = xmlres.Replace("?", "Û")
                            Catch ex As Exception
                            End Try
                            Try
                                xmlres = xmlres.Replace("�", "Û")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#372;") Then
                            Try
                                xmlres = xmlres.Replace("?", "Ŵ")
                            Catch ex As Exception
                            End Try
                            Try
                                xmlres = xmlres.Replace("�", "Ŵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#374;") Then
                            Try
                                xmlres = xmlres.Replace("?", "Ŷ")
                            Catch ex As Exception
                            End Try
                            Try
                                xmlres = xmlres.Replace("�", "Ŷ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#7824;") Then
                            Try
                                xmlres = xmlres.Replace("?", "Ẑ")
                            Catch ex As Exception
                            End Try
                            Try
                                xmlres = xmlres.Replace("�", "Ẑ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#226;") Then
                            Try
                                xmlres = xmlres.Replace("?", "â")
                            Catch ex As Exception
                            End Try
                            Try
                                xmlres = xmlres.Replace("�", "â")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#265;") Then
                            Try
                                xmlres = xmlres.Replace("?", "ĉ")
                            Catch ex As Exception
                            End Try
                            Try
                                xmlres = xmlres.Replace("�", "ĉ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#234;") Then
                            Try
                                xmlres = xmlres.Replace("?", "ê")
                            Catch ex As Exception
                            End Try
                            Try
                                xmlres = xmlres.Replace("�", "ê")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#285;") Then
                            Try
                                xmlres = xmlres.Replace("?", "ĝ")
                            Catch ex As Exception
                            End Try
                            Try
                                xmlres = xmlres.Replace("�", "ĝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#293;") Then
                            Try
                                xmlres = xmlres.Replace("?", "ĥ")
                            Catch ex As Exception
                            End Try
                            Try
                                xmlres = xmlres.Replace("�", "ĥ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#238;") Then
                            Try
                                xmlres = xmlres.Replace("?", "î")
                            Catch ex As Exception
                            End Try
                            Try
                                xmlres = xmlres.Replace("�", "î")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#309;") Then
                            Try
                                xmlres = xmlres.Replace("?", "ĵ")
                            Catch ex As Exception
                            End Try
                            Try
                                xmlres = xmlres.Replace("�", "ĵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#244;") Then
                            Try
                                xmlres = xmlres.Replace("?", "ô")
                            Catch ex As Exception
                            End Try
                            Try
                                xmlres = xmlres.Replace("�", "ô")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#349;") Then
                            Try
                                xmlres = xmlres.Replace("?", "ŝ")
                            Catch ex As Exception
                            End Try
                            Try
                                xmlres = xmlres.Replace("�", "ŝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#251;") Then
                            Try
                                xmlres = xmlres.Replace("?", "û")
                            Catch ex As Exception
                            End Try
                            Try
                                xmlres = xmlres.Replace("�", "û")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#373;") Then
                            Try
                                xmlres = xmlres.Replace("?", "ŵ")
                            Catch ex As Exception
                            End Try
                            Try
                                xmlres = xmlres.Replace("�", "ŵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#375;") Then
                            Try
                                xmlres = xmlres.Replace("?", "ŷ")
                            Catch ex As Exception
                            End Try
                            Try
                                xmlres = xmlres.Replace("�", "ŷ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#7825;") Then
                            Try
                                xmlres = xmlres.Replace("?", "ẑ")
                            Catch ex As Exception
                            End Try
                            Try
                                xmlres = xmlres.Replace("�", "ẑ")
                            Catch ex As Exception
                            End Try
                        Else
                            ' If the response is Nothing, this Replace throws and the Catch below
                            ' swallows it. The Nothing check after the request then skips this
                            ' ledger.
                            xmlres = xmlres.Replace("?", "")
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        ' HttpReplace is called here and again right after this Try, so it runs
                        ' twice per ledger; exceptions from either call are ignored.
                        HttpReplace()
                    Catch ex As Exception
                    End Try

                Catch ex As Exception
                    ' Any failure while building or sending a request ends the whole run, not just
                    ' this ledger.
                    EndProgressBar()
                    ' Exit Sub here comes before any sheet is added, so rows already gathered for
                    ' earlier ledgers are never written, and EmpRow and the filter do not run.
                    MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try

                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
                ' EndProgressBar runs once per ledger after the request, and the extraction
                ' message for that ledger is shown next.
                EndProgressBar()
                ' The message shows Ledger in its escaped form, such as "&amp;" in place of "&".
                processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")

                ' Under VB string comparison an empty response also equals Nothing, so both skip
                ' this ledger. Rows already gathered for earlier ledgers are still written to a
                ' sheet.
                If xmlres = Nothing Then
                    EndProgressBar()
                    ' No row is added for this ledger; the loop moves on to the next vendor.
                    Continue For
                End If

                Try
                    Dim input As String = xmlres
                    ' Encoded line breaks and &quot; are removed before parsing, so no loaded text
                    ' carries them.
                    Dim myRegex As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    ' Example: 'Line one&#13;&#10;Line two' becomes 'Line oneLine two', and 'Say
                    ' &quot;hi&quot;' becomes 'Say hi'. The CR-LF pair is listed first, so it is
                    ' removed as a single match.
                    Dim output As String = myRegex.Replace(input, "")
                    xmlres = output
                Catch ex As Exception
                End Try

                ' xmlres cannot be Nothing at this point, because the empty-response check above
                ' already skipped that case.
                Try
                    ' Chr(5) is a control character that XML 1.0 does not allow, so
                    ' XmlDocument.Load would reject the text. It is turned into a space.
                    xmlres = xmlres.Replace(Chr(5), " ")
                Catch ex As Exception
                End Try

                Try
                    ' A new document is created for each ledger, so nodes from one response never
                    ' mix with the next.
                    Dim xmlDOC As XmlDocument = New XmlDocument()
                    Try
                        ' If parsing the string fails, GetNewXMLFile is called with it and the
                        ' document is loaded from test_Db.XML instead. If that load also fails,
                        ' the outer Catch names this ledger in a message and skips its vouchers.
                        xmlDOC.Load(New StringReader(xmlres))
                    Catch ex As Exception
                        GetNewXMLFile(xmlres)
                        ' pfFolderPath is the base folder; the same file is deleted after the
                        ' sheet has been formatted.
                        xmlDOC.Load(pfFolderPath + "\WINCER\T_CAAT\test_Db.XML")
                    End Try

                    ' The path is absolute, so only VOUCHER nodes directly under the response
                    ' collection are read.
                    Dim objNodes = xmlDOC.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")
                    ' Each VOUCHER adds one row for its first entry, or a row with empty amounts
                    ' if it has no entries, plus one more row for each further entry.
                    For Each nd As XmlNode In objNodes
                        ' These are declared with initial values inside the loop, so each voucher
                        ' starts blank, and a failed read never carries over the previous
                        ' voucher's date, type or number.
                        Dim sDate As String = ""
                        Dim sVchType As String = ""
                        Dim sVchNo As String = ""
                        ' Stays Nothing when DATE is missing or empty, which leaves the date cell
                        ' blank.
                        Dim formatedDt As String = Nothing

                        Try
                            ' The three reads share one Try, so a missing node leaves that field
                            ' and every later field empty. For example, a missing VOUCHERTYPENAME
                            ' also leaves the number blank.
                            sDate = nd.SelectSingleNode("DATE").InnerText
                            sVchType = nd.SelectSingleNode("VOUCHERTYPENAME").InnerText
                            sVchNo = nd.SelectSingleNode("VOUCHERNUMBER").InnerText
                        Catch ex As Exception
                        End Try

                        Try
                            ' DATE is read as yyyyMMdd: characters 6-7 are the day, 4-5 the month
                            ' and 0-3 the year. The CDate result is replaced on the next line, and
                            ' the Catch builds the same text, so the cell gets day, getMonthName
                            ' of the month digits, and year either way. A DATE shorter than eight
                            ' characters makes the Catch throw as well. The outer handler then
                            ' skips this voucher and the rest of the ledger.
                            If sDate IsNot Nothing AndAlso sDate <> "" Then
                                ' CDate parses with the current culture. When it rejects the
                                ' day/month/year text, the Catch builds the same display text, so
                                ' the culture does not change the result. Example: for DATE text
                                ' whose month digits are '03' and day digits '07', the cell gets
                                ' '07', a space, getMonthName("03"), a space and the first four
                                ' characters.
                                formatedDt = CDate(sDate.Substring(6, 2) + "/" + sDate.Substring(4, 2) + "/" + sDate.Substring(0, 4))
                                formatedDt = sDate.Substring(6, 2) + " " + getMonthName(sDate.Substring(4, 2)) + " " + sDate.Substring(0, 4)
                            End If
                        Catch ex As Exception
                            formatedDt = sDate.Substring(6, 2) + " " + getMonthName(sDate.Substring(4, 2)) + " " + sDate.Substring(0, 4)
                        End Try

                        Try
                            ' On the unbound grid, the first ColumnCount assignment creates the
                            ' columns. Rows.Add cannot add a row while the grid has no columns, so
                            ' this must run before the Rows.Add below. Setting the same count
                            ' again later leaves existing rows untouched.
                            DGV_DisplayExt.Refresh()
                            ' The grid holds six columns: date, ledger, voucher type, number, then
                            ' the two amount columns 4 and 5.
                            DGV_DisplayExt.ColumnCount = 6
                        Catch ex As Exception
                        End Try

                        ' Only the date, type and number are written now. The ledger and amount
                        ' cells of this row are filled by whichever entry loop meets the first
                        ' entry.
                        DGV_DisplayExt.Rows.Add()
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = formatedDt
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = sVchType
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = sVchNo

                        ' Entries come from three places, LEDGERENTRIES.LIST,
                        ' ALLLEDGERENTRIES.LIST and ACCOUNTINGALLOCATIONS.LIST under inventory
                        ' entries. All three are handled the same way.
                        Dim objNodeRaisingLoops As XmlNodeList = nd.SelectNodes("LEDGERENTRIES.LIST")

                        ' iCount counts across all three entry lists of one voucher. Only the very
                        ' first entry found fills the row added above. Every later entry, from
                        ' whichever list, adds its own row that repeats the date, type and number.
                        ' A voucher with no entries keeps one row with an empty ledger and empty
                        ' amounts.
                        Dim iCount = 0
                        ' LEDGERENTRIES.LIST is read first, so when a voucher has entries in more
                        ' than one list, its first row shows the first LEDGERENTRIES.LIST entry.
                        For Each ndChild As XmlNode In objNodeRaisingLoops
                            If iCount = 0 Then
                                Dim sBTCGA As String = ""
                                Dim sAmount As String = ""
                                Try
                                    ' A missing LEDGERNAME leaves both name and amount empty,
                                    ' while a missing AMOUNT keeps the name. An empty amount has
                                    ' no '-', so it goes to column 5 as an empty string.
                                    sBTCGA = ndChild.SelectSingleNode("LEDGERNAME").InnerText
                                    sAmount = ndChild.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = sBTCGA
                                ' A minus sign sends the value to column 4; anything else goes to
                                ' column 5. When the text holds '=', only the part after the first
                                ' '=' is kept, with its "-₹ " or " ₹ " prefix removed. Without
                                ' '=', the column-4 value has every '-' removed.
                                If sAmount.Contains("-") Then
                                    ' Example: AMOUNT '-1500.00' has a minus and no '=', so column
                                    ' 4 gets '1500.00'; AMOUNT '2500.00' goes to column 5
                                    ' unchanged.
                                    If sAmount.Contains("=") Then
                                        ' words(1) is the text between the first '=' and any
                                        ' second '='; anything after a second '=' is dropped.
                                        Dim words As String() = sAmount.Split(New Char() {"="c})
                                        ' Only the exact sequence '-₹ ' is removed here; any other
                                        ' leftover characters are stripped by the digit filter
                                        ' after the ledger loop.
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = words(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = sAmount.Replace("-", "")
                                    End If
                                Else
                                    If sAmount.Contains("=") Then
                                        Dim words As String() = sAmount.Split(New Char() {"="c})
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = words(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = sAmount
                                    End If
                                End If
                            Else
                                Try
                                    DGV_DisplayExt.Refresh()
                                    DGV_DisplayExt.ColumnCount = 6
                                Catch ex As Exception
                                End Try
                                ' Each further entry gets its own row carrying the voucher's date,
                                ' type and number, so a credit row kept by the final filter still
                                ' shows which voucher it belongs to.
                                DGV_DisplayExt.Rows.Add()
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = formatedDt
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = sVchType
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = sVchNo

                                Dim sBTCGA1 As String = ""
                                Dim sAmount2 As String = ""
                                Try
                                    ' Reads and splits the amount the same way as for the first
                                    ' entry.
                                    sBTCGA1 = ndChild.SelectSingleNode("LEDGERNAME").InnerText
                                    sAmount2 = ndChild.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = sBTCGA1
                                If sAmount2.Contains("-") Then
                                    If sAmount2.Contains("=") Then
                                        Dim words As String() = sAmount2.Split(New Char() {"="c})
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = words(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = sAmount2.Replace("-", "")
                                    End If
                                Else
                                    If sAmount2.Contains("=") Then
                                        Dim words As String() = sAmount2.Split(New Char() {"="c})
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = words(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = sAmount2
                                    End If
                                End If
                            End If
                            ' Every entry counts, including ones whose fields failed to read, so
                            ' the first-entry slot is used only once per voucher.
                            iCount = iCount + 1
                        Next
                        Try
                            ' A failure inside this list ends only this list; iCount keeps its
                            ' value, so the next list still adds new rows.
                            Dim objNodeRaisingLoops1 As XmlNodeList = nd.SelectNodes("ALLLEDGERENTRIES.LIST")

                            ' Handled exactly like the list above; only the node path differs.
                            For Each ndChild1 As XmlNode In objNodeRaisingLoops1
                                If iCount = 0 Then
                                    Dim sBTCGA As String = ""
                                    Dim sAmount As String = ""
                                    Try
                                        sBTCGA = ndChild1.SelectSingleNode("LEDGERNAME").InnerText
                                        sAmount = ndChild1.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = sBTCGA
                                    If sAmount.Contains("-") Then
                                        If sAmount.Contains("=") Then
                                            Dim words As String() = sAmount.Split(New Char() {"="c})
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = words(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = sAmount.Replace("-", "")
                                        End If
                                    Else
                                        If sAmount.Contains("=") Then
                                            Dim words As String() = sAmount.Split(New Char() {"="c})
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = words(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = sAmount
                                        End If
                                    End If
                                Else
                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 6
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows.Add()
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = formatedDt
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = sVchType
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = sVchNo

                                    Dim sBTCGA1 As String = ""
                                    Dim sAmount2 As String = ""
                                    Try
                                        sBTCGA1 = ndChild1.SelectSingleNode("LEDGERNAME").InnerText
                                        sAmount2 = ndChild1.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = sBTCGA1
                                    If sAmount2.Contains("-") Then
                                        If sAmount2.Contains("=") Then
                                            Dim words As String() = sAmount2.Split(New Char() {"="c})
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = words(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = sAmount2.Replace("-", "")
                                        End If
                                    Else
                                        If sAmount2.Contains("=") Then
                                            Dim words As String() = sAmount2.Split(New Char() {"="c})
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = words(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = sAmount2
                                        End If
                                    End If
                                End If
                                iCount = iCount + 1
                            Next
                        Catch ex As Exception
                        End Try

                        Try
                            ' A relative path two levels deep: the allocations under every
                            ' inventory line of the voucher come back as one list, in document
                            ' order.
                            Dim objNodeRaisingLoops1 As XmlNodeList = nd.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")

                            For Each ndChild1 As XmlNode In objNodeRaisingLoops1
                                If iCount = 0 Then
                                    Dim sBTCGA As String = ""
                                    Dim sAmount As String = ""
                                    Try
                                        sBTCGA = ndChild1.SelectSingleNode("LEDGERNAME").InnerText
                                        sAmount = ndChild1.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = sBTCGA
                                    If sAmount.Contains("-") Then
                                        If sAmount.Contains("=") Then
                                            Dim words As String() = sAmount.Split(New Char() {"="c})
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = words(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = sAmount.Replace("-", "")
                                        End If
                                    Else
                                        If sAmount.Contains("=") Then
                                            Dim words As String() = sAmount.Split(New Char() {"="c})
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = words(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = sAmount
                                        End If
                                    End If
                                Else
                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 6
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows.Add()
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = formatedDt
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = sVchType
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = sVchNo

                                    Dim sBTCGA1 As String = ""
                                    Dim sAmount2 As String = ""
                                    Try
                                        sBTCGA1 = ndChild1.SelectSingleNode("LEDGERNAME").InnerText
                                        sAmount2 = ndChild1.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = sBTCGA1
                                    If sAmount2.Contains("-") Then
                                        If sAmount2.Contains("=") Then
                                            Dim words As String() = sAmount2.Split(New Char() {"="c})
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = words(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = sAmount2.Replace("-", "")
                                        End If
                                    Else
                                        If sAmount2.Contains("=") Then
                                            Dim words As String() = sAmount2.Split(New Char() {"="c})
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = words(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = sAmount2
                                        End If
                                    End If
                                End If
                                iCount = iCount + 1
                            Next
                        Catch ex As Exception
                        End Try
                    Next
                Catch ex As Exception
                    ' Reached when the document cannot be loaded or a voucher step fails outside
                    ' its own Try. The message uses the raw vVendor name, rows already added for
                    ' this ledger stay in the grid, and the loop moves on.
                    MessageBox.Show("Error in reading " & vVendor.ToString & " transactions: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Try
            Next

            Try
                ' Both amount columns are cut down to digits and dots, so "1,234.50" becomes
                ' "1234.50". Signs, separators and currency marks all go, so column 4 values end
                ' up unsigned.
                For iRowDel As Integer = 0 To DGV_DisplayExt.Rows.Count - 1

                    If DGV_DisplayExt.Rows(iRowDel).Cells(4).Value IsNot Nothing Then
                        ' The '-' removal is repeated by the digit filter below, which drops '-'
                        ' along with every other non-digit.
                        Dim sDebitValue As String = DGV_DisplayExt.Rows(iRowDel).Cells(4).Value.ToString.Replace("-", "")
                        DGV_DisplayExt.Rows(iRowDel).Cells(4).Value = sDebitValue
                        Dim ss As String = DGV_DisplayExt.Rows(iRowDel).Cells(4).Value
                        ' In VB an empty string compares equal to Nothing, so this test skips both
                        ' Nothing and "".
                        If ss <> Nothing Then
                            ' For Each keeps walking the string as it was when the loop began.
                            ' Each Replace removes every copy of a rejected character at once, so
                            ' repeated characters are already gone from ss when met again.
                            For Each c As Char In ss
                                ' Example: '500.00 Dr' becomes '500.00'. Every dot is kept, so
                                ' '1.2.3' stays as it is.
                                If c <> "."c AndAlso Not ("0"c <= c AndAlso c <= "9"c) Then
                                    ss = ss.Replace(c, String.Empty)
                                End If
                            Next
                        End If
                        ' A value with no digit or dot ends up here as an empty string.
                        DGV_DisplayExt.Rows(iRowDel).Cells(4).Value = ss
                    End If

                    If DGV_DisplayExt.Rows(iRowDel).Cells(5).Value IsNot Nothing Then

                        ' Column 5 gets only the digit filter, because values placed there came
                        ' from amounts with no '-' in them.
                        Dim sss As String = DGV_DisplayExt.Rows(iRowDel).Cells(5).Value
                        If sss <> Nothing Then
                            For Each c As Char In sss
                                If c <> "."c AndAlso Not ("0"c <= c AndAlso c <= "9"c) Then
                                    sss = sss.Replace(c, String.Empty)
                                End If
                            Next
                        End If
                        ' If the credit text loses every character, it is written back as an empty
                        ' string, which the blank-cell filter at the end treats as no credit and
                        ' deletes.
                        DGV_DisplayExt.Rows(iRowDel).Cells(5).Value = sss
                    End If

                Next
            Catch ex As Exception
            End Try
            ' This alignment affects only the grid; the sheet gets its own alignment after the
            ' paste.
            DGV_DisplayExt.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_DisplayExt.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            ' Set before either sheet branch, so it holds the report name on both paths.
            GFName = "FixedAssetsSoldDuringYear"
            ' RowCount is zero when every ledger failed to load, returned nothing, or held no
            ' vouchers.
            If DGV_DisplayExt.RowCount = 0 Then
                EndProgressBar()
                Try
                    ' The added sheet becomes the active sheet, and every later ActiveSheet call
                    ' writes to it. Nothing may activate another sheet in between.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                    Dim sheetname1 As String = "FixedAssetsSoldDuringYear"
                    Try
                        ' If ListOfSheetNames or the rename throws, the sheet keeps the name Excel
                        ' gave it, and the message is still written.
                        SheetFileName = ListOfSheetNames(sheetname1)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
                    Catch ex As Exception
                    End Try

                    ' A1:XFD1048576 spans every cell of a sheet in the current workbook format.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    ' On this path row 1 gets only this message; no header row is written.
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "No Records Found"
                    ' The whole sheet is still selected, so bold applies to every cell, not only
                    ' A1.
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    ' Returning here skips EmpRow and the credit filter at the end of the method.
                    Return
                Catch ex As Exception
                End Try
                ' Reached only if one of the steps for the empty-result sheet throws.
                Exit Sub
            End If

            'Code For Creating a New Sheet and Paste The Content:
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            ' From here on, an exception goes through the outer Catch without a message and on to
            ' EmpRow and the credit filter on this sheet.
            bSheetAdded = True


            Dim sheetname As String = "FixedAssetsSoldDuringYear"
            Try
                ' Same naming step as in the empty-result branch; if it fails, the default name
                ' stays.
                SheetFileName = ListOfSheetNames(sheetname)
                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
            Catch ex As Exception
            End Try

            Try
                ' Called after the sheet is added and before anything is pasted; exceptions from
                ' it are ignored.
                Delimiters()
            Catch ex As Exception
            End Try

            Dim oSourceRange As Object


            For iCol As Integer = 0 To DGV_DisplayExt.Columns.Count - 1
                ' Sheet columns start at 1 and grid columns at 0, so grid column iCol fills sheet
                ' column iCol + 1, putting the headers in A1 to F1.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, iCol + 1) = DGV_DisplayExt.Columns(iCol).HeaderText.ToString
            Next
            Dim oSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            oSourceRange = oSheet
            ' Passing Missing.Value as the second argument leaves it out, so the range is just A1,
            ' and the whole of row 1 turns bold.
            oSourceRange.Range("A1", misValue).EntireRow.Font.Bold = True

            ' Without header text the copied block holds only data rows. Headers are written to
            ' row 1 separately and the data lands from A3, leaving row 2 empty until the filter at
            ' the end removes it.
            DGV_DisplayExt.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText

            ' SelectAll makes GetClipboardContent return every cell. Its text form has one line
            ' per row with tabs between cells, and Excel splits that into columns when pasting.
            DGV_DisplayExt.SelectAll()
            ' TryCast gives Nothing if no Unicode text is available, and SetText then throws; that
            ' goes to the outer Catch, which, with the flag set, carries on to EmpRow.
            Dim sCopiedData As String = TryCast(DGV_DisplayExt.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
            ' The paste goes through the system clipboard, replacing whatever it held. Unicode
            ' text keeps accented ledger names intact.
            Clipboard.SetText(sCopiedData, TextDataFormat.UnicodeText)

            Globals.ThisAddIn.Application.ActiveSheet.Range("A3").Select()
            ' Paste with no arguments places the clipboard text at the selected cell, so the block
            ' fills columns A to F from row 3 down, one sheet row per grid row.
            Globals.ThisAddIn.Application.ActiveSheet.Paste()

            oSourceRange = Nothing

            ' oSheet is not used after this point; later steps reach the sheet again through
            ' ActiveSheet.
            releaseObject1(oSheet)
            'Code ends here for copying

            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            ' Autofit runs here and again after the header row is styled, so the final widths
            ' account for the bold headers.
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            ' UsedRange here spans the header row and the pasted data, so every filled cell is set
            ' to top and left before the header and numeric columns are changed.
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            ' FreezePanes freezes the rows above the selected row, so selecting row 2 keeps row 1
            ' in view while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            ' The header row alone is centred both ways, overriding the top and left alignment set
            ' above for row 1.
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            ' The count comes from UsedRange, which starts in column A because of the headers, so
            ' iAutoFit + 1 walks A, B, C and so on. Example: six used columns give iAutoFit 0 to
            ' 5.
            For iAutoFit As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, iAutoFit + 1).entirecolumn.select()

                ' Autofit can make a column very wide. Widths are capped at 80 and the text wraps
                ' instead.
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, iAutoFit + 1).entirecolumn.WrapText = True
                End If

                ' Selecting the header cell shrinks the selection back to one cell before the next
                ' column is checked.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, iAutoFit + 1).select()
            Next
            Try
                ' Column A was set left-aligned above; this makes it right-aligned, along with D,
                ' E and F. Cells on Application refers to the active sheet.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 1).Select()
            Catch ex As Exception
            End Try
            Try
                ' E and F are the two amount columns at this point, before the debit column is
                ' removed.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select()
                ' After column E is deleted at the end, the Comma-styled credit column becomes
                ' column E.
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            ' The progress display ends before the file cleanup and the header steps.
            EndProgressBar()
            Try
                ' Removes the fallback file that is written when direct parsing fails. Runs that
                ' end earlier leave it in place.
                If File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
            Catch ex As Exception
            End Try
            ' Called outside any Try, so an exception here goes to the outer Catch, which carries
            ' on to EmpRow because a sheet has already been added.
            FreezeHeaderRow()
            Try
                ' Runs before the filter, so any header change it makes happens before 'Amount' is
                ' written to E1.
                HormoniseColName()
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

        Catch ex As Exception
            ' Both settings are restored whether or not a sheet exists; DisplayAlerts is turned
            ' off again before the filter.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            ' With a sheet added there is no message and no exit. Control leaves the Catch and
            ' continues to EmpRow and the filter, so a partly filled sheet is still trimmed.
            If Not bSheetAdded Then
                EndProgressBar()
                MessageBox.Show("Error: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
        End Try
        Try
            ' Reached after a normal finish, and after a caught failure once the sheet exists;
            ' LastRow below is read only after this runs.
            EmpRow()
        Catch ex As Exception
        End Try
        ' UsedRange starts at row 1 because of the header row, so its row count is the number of
        ' the last used row.
        Dim LastRow As Integer = CInt(Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count)
        ' Example: headers in row 1, an empty row 2 and pasted data in rows 3 to 10 give a LastRow
        ' of 10, so the filter covers A1:F10.
        Try
            ' Alerts are off so that deleting rows and columns does not stop for a prompt.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            ' The filter is started from A1, so the header row serves as the filter header.
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' Called with no arguments on A1, this switches AutoFilter on; the call with Field
            ' below then sets the range explicitly to columns A to F down to LastRow.
            Globals.ThisAddIn.Application.Selection.AutoFilter()
            Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & LastRow & "").Select()
            ' Rows 2 to LastRow were selected before this filter runs. With the filter on,
            ' deleting whole rows removes only the visible ones. So every row whose column F
            ' (credit) is blank is deleted, including the empty row 2 and any voucher row that got
            ' no ledger entry.
            Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$F$" & LastRow & "").AutoFilter(Field:=6, Criteria1:="=")
            ' Shifting up closes the gaps. Example: if rows 3 and 5 have a blank credit and row 4
            ' has one, rows 2, 3 and 5 are removed and the old row 4 moves up to row 2.
            Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlUp)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' ShowAllData clears the criterion so all remaining rows are visible; the filter
            ' arrows stay on row 1.
            Globals.ThisAddIn.Application.ActiveSheet.ShowAllData()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' Column E (debit) is removed only after the filter on field 6 has run. Done earlier,
            ' field 6 would no longer be the credit column. The credit data now moves into E and
            ' takes the Amount header.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Delete()
            Globals.ThisAddIn.Application.ActiveSheet.Range("E1").Select()
            ' A plain text value set through FormulaR1C1 is stored as a constant, so E1 simply
            ' reads 'Amount'.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Amount"
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

        Catch ex As Exception
        End Try

    End Sub

End Class
