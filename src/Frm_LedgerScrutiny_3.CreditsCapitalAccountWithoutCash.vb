' For each ledger name in Ary_CrCapitalAcct4Ledegrs, fetches the vouchers in the chosen date range
' from an XML request service and flattens every ledger entry of each voucher into rows of the
' DGV_DisplayExt grid. It then copies the whole grid onto a new Excel worksheet through the
' clipboard. Ledger names are escaped for XML before they are spliced into the request, and stray
' characters in each reply are patched before parsing. A voucher is kept or dropped as a whole by
' whether any of its entries names the ledger "Cash", and the shared CapitalVouchersWithCash flag
' decides which side is kept. CashCreditsInCapitalAccount sets that flag around a call to the main
' routine and clears it afterwards.
Imports System.Data.OleDb
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Win32
Imports System.Xml
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text.RegularExpressions
Imports System.Data.SqlClient
Imports Newtonsoft.Json
Imports System.Management
Imports System.Math
Imports WINCER_PF

Partial Public Class Frm_LedgerScrutiny_3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs in stages that depend on each other. The grid is emptied, then every ledger is fetched
    ''' and its vouchers appended and filtered. The amount columns are cleaned over all rows at
    ''' once, and only then is one sheet written. Three paths leave early: a failure building or
    ''' sending a request ends the whole method with a message, an empty grid yields a "No Records
    ''' Found" sheet, and an error outside the inner handlers lands in the outer Catch. Neither
    ''' early Exit Sub reaches EmpRow at the end.
    ''' </summary>
    Private Sub CreditsCapitalAccountWithoutCash()
        ' Redraws and Excel prompts are switched off for the run. The outer Catch turns both back
        ' on, and the request-error path turns ScreenUpdating back on before it exits.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' The data source is cleared before Rows.Clear because a DataGridView refuses to clear
        ' rows while it is bound. Once unbound, the grid can be given columns with ColumnCount and
        ' filled row by row below.
        DGV_DisplayExt.DataSource = Nothing
        DGV_DisplayExt.Rows.Clear()
        Try
            GlobalVariable1.StartProgressBar1()
            Dim vRes As String
            vRes = Nothing
            ' RequestXML is a shared field that is rebuilt from scratch for each ledger below, so
            ' no text from the previous request carries over.
            RequestXML = Nothing
            Dim gdata As Object
            ' Each element is turned into text with ToString and held in the shared Ledger field,
            ' which is then escaped in place. The escaped form is what later appears in the
            ' progress and error messages, so a ledger "A & B" is shown as "A &amp; B".
            For Each gdata In Ary_CrCapitalAcct4Ledegrs
                Ledger = gdata.ToString
                ' The ledger name is spliced into the request XML as text, so "&" must become
                ' "&amp;", and "<" and ">" "&lt;" and "&gt;". A double quote is dropped because the
                ' name sits between literal quotes inside CHILDOF. Each check below runs in turn,
                ' so every listed character found is rewritten. The accented letters go out as
                ' numeric character references, e.g. "Ê" as "&#202;".
                If Ledger.Contains("&") Then
                    Try
                        ' The ampersand step has to come first. Every later step writes entities
                        ' that begin with "&", and running this step after them would turn
                        ' "&#202;" into "&amp;#202;".
                        Ledger = Ledger.Replace("&", "&amp;")
                    Catch ex As Exception
                    End Try
                End If
                If Ledger.Contains("""") Then
                    Try
                        Ledger = Ledger.Replace("""", "")
                    Catch ex As Exception
                    End Try
                End If
                ' The accented capitals, and after them the lower-case letters, are each swapped
                ' for their decimal character reference. The reply patch further down looks for
                ' these same references in the escaped name to decide which letter to restore.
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
                ' Angle brackets are escaped after the ampersand step, so the "&" that starts
                ' "&lt;" and "&gt;" is left alone. A name such as "A<B" goes out as "A&lt;B".
                Ledger = Ledger.Replace("<", "&lt;").Replace(">", "&gt;")


                Try
                    ' The range dates are written day/month/year with no zero padding, so a day of
                    ' 5 stays "5" rather than "05". Each date sits inside literal double quotes
                    ' within its element. The escaped ledger name goes into CHILDOF between
                    ' quotes, and the collection asks for that ledger's vouchers with the fields
                    ' in FETCH. A failure while building this text or sending it drops to the
                    ' Catch at the end of this block.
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
                                    "<SVFROMDATE TYPE=""Date"">""" & Dtp_StartDate_Ext.Value.Day & "/" & Dtp_StartDate_Ext.Value.Month & "/" & Dtp_StartDate_Ext.Value.Year & """</SVFROMDATE>" & _
                                    "<SVTODATE TYPE=""Date"">""" & Dtp_EndDate_Ext.Value.Day & "/" & Dtp_EndDate_Ext.Value.Month & "/" & Dtp_EndDate_Ext.Value.Year & """</SVTODATE>" & _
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

                    vRes = Nothing
                    ' The call takes no arguments, and RequestXML has just been set for this
                    ' ledger. Whatever it returns, including Nothing, is what the patching and
                    ' parsing below work on.
                    vRes = GlobalVariable1.Response_TallyRequest()

                    ' Only the first branch whose reference occurs in the escaped name runs. That
                    ' branch turns every "?" and every U+FFFD replacement character in the whole
                    ' reply into its one letter. For a ledger "Ê1", each "?" anywhere in the reply
                    ' becomes "Ê", including in other ledger names and narrations. A name holding
                    ' both "Â" and "ê" only gets "Â" restored, because that branch comes first.
                    Try
                        If Ledger.Contains("&#194;") Then
                            Try
                                vRes = vRes.Replace("?", "Â")
                            Catch ex As Exception
                            End Try
                            Try
                                vRes = vRes.Replace("�", "Â")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#264;") Then
                            Try
                                vRes = vRes.Replace("?", "Ĉ")
                            Catch ex As Exception
                            End Try
                            Try
                                vRes = vRes.Replace("�", "Ĉ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#202;") Then
                            Try
                                vRes = vRes.Replace("?", "Ê")
                            Catch ex As Exception
                            End Try
                            Try
                                vRes = vRes.Replace("�", "Ê")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#284;") Then
                            Try
                                vRes = vRes.Replace("?", "Ĝ")
                            Catch ex As Exception
                            End Try
                            Try
                                vRes = vRes.Replace("�", "Ĝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#292;") Then
                            Try
                                vRes = vRes.Replace("?", "Ĥ")
                            Catch ex As Exception
                            End Try
                            Try
                                vRes = vRes.Replace("�", "Ĥ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#206;") Then
                            Try
                                vRes = vRes.Replace("?", "Î")
                            Catch ex As Exception
                            End Try
                            Try
                                vRes = vRes.Replace("�", "Î")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#308;") Then
                            Try
                                vRes = vRes.Replace("?", "Ĵ")
                            Catch ex As Exception
                            End Try
                            Try
                                vRes = vRes.Replace("�", "Ĵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#212;") Then
                            Try
                                vRes = vRes.Replace("?", "Ô")
                            Catch ex As Exception
                            End Try
                            Try
                                vRes = vRes.Replace("�", "Ô")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#348;") Then
                            Try
                                vRes = vRes.Replace("?", "Ŝ")
                            Catch ex As Exception
                            End Try
                            Try
                                vRes = vRes.Replace("�", "Ŝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#219;") Then
                            Try
                                vRes = vRes.Replace("?", "Û")
                            Catch ex As Exception
                            End Try
                            Try
                                vRes = vRes.Replace("�", "Û")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#372;") Then
                            Try
                                vRes = vRes.Replace("?", "Ŵ")
                            Catch ex As Exception
                            End Try
                            Try
                                vRes = vRes.Replace("�", "Ŵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#374;") Then
                            Try
                                vRes = vRes.Replace("?", "Ŷ")
                            Catch ex As Exception
                            End Try
                            Try
                                vRes = vRes.Replace("�", "Ŷ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#7824;") Then
                            Try
                                vRes = vRes.Replace("?", "Ẑ")
                            Catch ex As Exception
                            End Try
                            Try
                                vRes = vRes.Replace("�", "Ẑ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#226;") Then
                            Try
                                vRes = vRes.Replace("?", "â")
                            Catch ex As Exception
                            End Try
                            Try
                                vRes = vRes.Replace("�", "â")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#265;") Then
                            Try
                                vRes = vRes.Replace("?", "ĉ")
                            Catch ex As Exception
                            End Try
                            Try
                                vRes = vRes.Replace("�", "ĉ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#234;") Then
                            Try
                                vRes = vRes.Replace("?", "ê")
                            Catch ex As Exception
                            End Try
                            Try
                                vRes = vRes.Replace("�", "ê")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#285;") Then
                            Try
                                vRes = vRes.Replace("?", "ĝ")
                            Catch ex As Exception
                            End Try
                            Try
                                vRes = vRes.Replace("�", "ĝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#293;") Then
                            Try
                                vRes = vRes.Replace("?", "ĥ")
                            Catch ex As Exception
                            End Try
                            Try
                                vRes = vRes.Replace("�", "ĥ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#238;") Then
                            Try
                                vRes = vRes.Replace("?", "î")
                            Catch ex As Exception
                            End Try
                            Try
                                vRes = vRes.Replace("�", "î")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#309;") Then
                            Try
                                vRes = vRes.Replace("?", "ĵ")
                            Catch ex As Exception
                            End Try
                            Try
                                vRes = vRes.Replace("�", "ĵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#244;") Then
                            Try
                                vRes = vRes.Replace("?", "ô")
                            Catch ex As Exception
                            End Try
                            Try
                                vRes = vRes.Replace("�", "ô")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#349;") Then
                            Try
                                vRes = vRes.Replace("?", "ŝ")
                            Catch ex As Exception
                            End Try
                            Try
                                vRes = vRes.Replace("�", "ŝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#251;") Then
                            Try
                                vRes = vRes.Replace("?", "û")
                            Catch ex As Exception
                            End Try
                            Try
                                vRes = vRes.Replace("�", "û")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#373;") Then
                            Try
                                vRes = vRes.Replace("?", "ŵ")
                            Catch ex As Exception
                            End Try
                            Try
                                vRes = vRes.Replace("�", "ŵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#375;") Then
                            Try
                                vRes = vRes.Replace("?", "ŷ")
                            Catch ex As Exception
                            End Try
                            Try
                                vRes = vRes.Replace("�", "ŷ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#7825;") Then
                            Try
                                vRes = vRes.Replace("?", "ẑ")
                            Catch ex As Exception
                            End Try
                            Try
                                vRes = vRes.Replace("�", "ẑ")
                            Catch ex As Exception
                            End Try
                        Else
                            ' When the name has no listed accented letter, question marks are
                            ' deleted outright and replacement characters stay. If vRes is
                            ' Nothing, this Replace throws and the Catch just below swallows it.
                            ' vRes then stays Nothing, and the empty check further on skips the
                            ' ledger.
                            vRes = vRes.Replace("?", "")
                        End If
                    Catch ex As Exception
                    End Try

                    Try
                        ' HttpReplace runs here and again just after this Try on the normal path.
                        ' Both calls are wrapped, so a failure inside it never stops the ledger
                        ' loop.
                        GlobalVariable1.HttpReplace()
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    ' Reached only by errors the inner handlers do not catch, such as a failure of
                    ' the request call. Exit Sub ends the whole method, so ledgers after this one
                    ' are never fetched, no sheet is written, and EmpRow is not called.
                    GlobalVariable1.EndProgressBar()
                    MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception
                End Try
                ' The progress bar is ended before processThread shows the extraction message for
                ' this ledger. The empty-reply branch below ends it again before moving on to the
                ' next ledger.
                GlobalVariable1.EndProgressBar()
                processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")
                ' In Visual Basic a String compared with = Nothing is also true for "", so an
                ' empty response skips this ledger too. The remaining ledgers are still fetched
                ' and all gathered rows are written to the sheet.
                If vRes = Nothing Then
                    GlobalVariable1.EndProgressBar()
                    Continue For
                End If
                Try
                    Dim resText As String = vRes


                    ' Encoded line breaks and &quot; entities are removed outright before parsing.
                    ' Multi-line text is joined with no separator and quote marks vanish, e.g.
                    ' "Line1&#13;&#10;Line2" becomes "Line1Line2".
                    Dim rgx As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    Dim result As String = rgx.Replace(resText, "")

                    vRes = result
                Catch ex As Exception
                End Try

                Try
                    ' A raw character with code 5 is not allowed in XML 1.0 text, so it is turned
                    ' into a space here. Left in, it would make the string load below fail and
                    ' send parsing to its Catch.
                    vRes = vRes.Replace(ChrW(5), " ")
                Catch ex As Exception
                End Try

                Try
                    ' If parsing the string fails, GetNewXMLFile(vRes) runs and test_Db.XML under
                    ' pfFolderPath is loaded instead. A second failure is caught by the enclosing
                    ' Try, which tells of it and skips every voucher of this ledger. That file is
                    ' deleted near the end only on the path that writes rows to a sheet.
                    Dim doc = New XmlDocument()
                    Try
                        doc.Load(New System.IO.StringReader(vRes))
                    Catch ex As Exception
                        GetNewXMLFile(vRes)
                        doc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                    End Try
                    ' The absolute path picks only VOUCHER elements that sit directly under that
                    ' chain. A reply with a different shape yields an empty list, so the loop
                    ' below does not run and this ledger adds no rows, with no message shown.
                    Dim Voucher As XmlNodeList = doc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")


                    For Each node As System.Xml.XmlNode In Voucher

                        ' flg counts the grid rows this voucher adds, so the cash test can remove
                        ' them together. VchList gathers the ledger names from all three entry
                        ' lists of the voucher. Both start fresh for each voucher.
                        Dim flg As Integer = 0
                        Dim VchList As New ArrayList
                        Dim vDate, VchType, VchNo, DisplayDate As String
                        vDate = "" : VchType = "" : VchNo = "" : DisplayDate = Nothing
                        Try
                            ' The three reads share one Try, so the first missing element stops
                            ' the rest. With no VOUCHERTYPENAME, SelectSingleNode returns Nothing
                            ' and InnerText throws, so VchNo stays "" even when VOUCHERNUMBER is
                            ' present. A missing DATE leaves all three values empty.
                            vDate = node.SelectSingleNode("DATE").InnerText
                            VchType = node.SelectSingleNode("VOUCHERTYPENAME").InnerText
                            VchNo = node.SelectSingleNode("VOUCHERNUMBER").InnerText


                        Catch ex As Exception
                        End Try

                        Try
                            ' vDate starts as "" and InnerText never gives Nothing, so the IsNot
                            ' test is always True. Because this Or does not short-circuit, the
                            ' block always runs. For a value shaped yyyyMMdd, positions 6-7 give
                            ' the day, 4-5 the month handed to getMonthName, and 0-3 the year. An
                            ' empty or shorter vDate makes Substring throw here and again in the
                            ' Catch. That second throw ends this ledger at the "Error reading"
                            ' message and skips its remaining vouchers.
                            If vDate IsNot Nothing = True Or vDate <> "" Then
                                ' The CDate result is overwritten at once by the next line, so its
                                ' only effect is whether the Catch runs. The Catch builds the same
                                ' day, month-name and year text, so the shown date is the same
                                ' either way.
                                DisplayDate = CDate(vDate.Substring(6, 2) & "/" & vDate.Substring(4, 2) & "/" & vDate.Substring(0, 4))
                                DisplayDate = vDate.Substring(6, 2) & " " & getMonthName(vDate.Substring(4, 2)) & " " & vDate.Substring(0, 4)
                            End If
                        Catch ex As Exception
                            DisplayDate = vDate.Substring(6, 2) & " " & getMonthName(vDate.Substring(4, 2)) & " " & vDate.Substring(0, 4)
                        End Try

                        Try
                            ' ColumnCount is set before every added row. Because the grid is
                            ' unbound, the first call creates six columns, and a grid without
                            ' columns cannot take a new row. These same six columns later feed the
                            ' sheet's header row and the pasted data.
                            DGV_DisplayExt.Refresh()
                            DGV_DisplayExt.ColumnCount = 6
                        Catch ex As Exception
                        End Try
                        'row insert
                        DGV_DisplayExt.Rows().Add()
                        'removing cash
                        flg += 1
                        ' Every voucher first gets one row with its date, voucher type and number
                        ' in cells 0, 2 and 3. Cell 1 takes a ledger name, cell 4 an amount
                        ' holding a minus sign, and cell 5 any other amount. The first entry read
                        ' below fills this row.
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = DisplayDate
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VchType
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VchNo

                        ' nod is shared by this loop and the two that follow, so only the
                        ' voucher's very first entry, from whichever list has one, fills the row
                        ' just added. Every later entry adds its own row with the voucher's date,
                        ' type and number repeated. For example, take a voucher with no
                        ' LEDGERENTRIES, two ALLLEDGERENTRIES and one inventory allocation. The
                        ' first ALLLEDGERENTRIES fills the row, the other two entries add rows,
                        ' and flg ends at 3.
                        Dim LedEntry As XmlNodeList = node.SelectNodes("LEDGERENTRIES.LIST")
                        Dim nod As Integer = 0
                        For Each nods As XmlNode In LedEntry

                            If nod = 0 Then
                                Dim LName As String = "", LAmount As String = ""
                                Try
                                    ' As above, a missing LEDGERNAME leaves both values empty and
                                    ' adds nothing to VchList. A missing AMOUNT keeps the name,
                                    ' which is still listed for the cash test.
                                    LName = nods.SelectSingleNode("LEDGERNAME").InnerText
                                    VchList.Add(LName)
                                    LAmount = nods.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try

                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LName

                                ' Any "-" anywhere in the text sends the amount to cell 4, and all
                                ' other amounts go to cell 5. When the text holds "=", only the
                                ' piece after the first "=" is kept: "P=-₹ 50" splits into "P" and
                                ' "-₹ 50", and the replace leaves "50". Without "=", "-1200.50"
                                ' becomes "1200.50" in cell 4. Any symbols or spaces that remain
                                ' are stripped by the cleanup pass after the ledger loop.
                                If LAmount.Contains("-") Then
                                    If LAmount.Contains("=") Then
                                        Dim sptamount() = LAmount.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = sptamount(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = LAmount.Replace("-", "")
                                    End If
                                Else
                                    If LAmount.Contains("=") Then
                                        Dim sptamount() = LAmount.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = sptamount(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = LAmount
                                    End If

                                End If
                            Else
                                ' This branch repeats the row setup for a later entry. A new row
                                ' is added, flg grows by one so the cash test can remove the row,
                                ' and the voucher's date, type and number are copied onto it.
                                Try
                                    DGV_DisplayExt.Refresh()
                                    DGV_DisplayExt.ColumnCount = 6
                                Catch ex As Exception
                                End Try
                                'row insert
                                DGV_DisplayExt.Rows().Add()
                                'removing cash
                                flg += 1
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = DisplayDate
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VchType
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VchNo

                                Dim LName As String = "", LAmount As String = ""

                                Try
                                    LName = nods.SelectSingleNode("LEDGERNAME").InnerText
                                    VchList.Add(LName)
                                    LAmount = nods.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try

                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LName
                                If LAmount.Contains("-") Then
                                    If LAmount.Contains("=") Then
                                        Dim sptamount() = LAmount.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = sptamount(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = LAmount.Replace("-", "")
                                    End If
                                Else
                                    If LAmount.Contains("=") Then
                                        Dim sptamount() = LAmount.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = sptamount(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = LAmount
                                    End If

                                End If
                            End If
                            ' nod is not reset before the next list, which keeps the following
                            ' loops from overwriting the voucher's first row.
                            nod += 1
                        Next
                        Try
                            ' This list and the inventory allocations below each sit inside their
                            ' own Try. A failure inside one list skips the rest of that list only,
                            ' and the voucher still reaches the cash test.
                            Dim LedEntryAll As XmlNodeList = node.SelectNodes("ALLLEDGERENTRIES.LIST")

                            For Each nods As XmlNode In LedEntryAll
                                If nod = 0 Then
                                    Dim LName As String = "", LAmount As String = ""

                                    Try
                                        LName = nods.SelectSingleNode("LEDGERNAME").InnerText
                                        VchList.Add(LName)
                                        LAmount = nods.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try

                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LName
                                    If LAmount.Contains("-") Then
                                        If LAmount.Contains("=") Then
                                            Dim sptamount() = LAmount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = sptamount(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = LAmount.Replace("-", "")
                                        End If
                                    Else
                                        If LAmount.Contains("=") Then
                                            Dim sptamount() = LAmount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = sptamount(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = LAmount
                                        End If
                                    End If
                                Else
                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 6
                                    Catch ex As Exception
                                    End Try
                                    'row insert
                                    DGV_DisplayExt.Rows().Add()
                                    'removing cash
                                    flg += 1
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = DisplayDate
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VchType
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VchNo

                                    Dim LName As String = "", LAmount As String = ""

                                    Try
                                        LName = nods.SelectSingleNode("LEDGERNAME").InnerText
                                        VchList.Add(LName)
                                        LAmount = nods.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try

                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LName
                                    If LAmount.Contains("-") Then
                                        If LAmount.Contains("=") Then
                                            Dim sptamount() = LAmount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = sptamount(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = LAmount.Replace("-", "")
                                        End If
                                    Else
                                        If LAmount.Contains("=") Then
                                            Dim sptamount() = LAmount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = sptamount(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = LAmount
                                        End If
                                    End If
                                End If
                                nod += 1
                            Next
                        Catch ex As Exception
                        End Try

                        Try
                            ' The two-step path collects the allocation entries under every
                            ' inventory entry of the voucher, in document order. Each one is
                            ' treated like a ledger entry, so its ledger name also counts for the
                            ' cash test.
                            Dim LedEntryAllB As XmlNodeList = node.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")

                            For Each nods As XmlNode In LedEntryAllB
                                If nod = 0 Then
                                    Dim LName As String = "", LAmount As String = ""

                                    Try
                                        LName = nods.SelectSingleNode("LEDGERNAME").InnerText
                                        VchList.Add(LName)
                                        LAmount = nods.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try

                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LName
                                    If LAmount.Contains("-") Then
                                        If LAmount.Contains("=") Then
                                            Dim sptamount() = LAmount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = sptamount(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = LAmount.Replace("-", "")
                                        End If
                                    Else
                                        If LAmount.Contains("=") Then
                                            Dim sptamount() = LAmount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = sptamount(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = LAmount
                                        End If
                                    End If
                                Else
                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 6
                                    Catch ex As Exception
                                    End Try
                                    'row insert
                                    DGV_DisplayExt.Rows().Add()
                                    'removing cash
                                    flg += 1
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = DisplayDate
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VchType
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VchNo

                                    Dim LName As String = "", LAmount As String = ""


                                    Try
                                        LName = nods.SelectSingleNode("LEDGERNAME").InnerText
                                        VchList.Add(LName)
                                        LAmount = nods.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try

                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LName
                                    If LAmount.Contains("-") Then
                                        If LAmount.Contains("=") Then
                                            Dim sptamount() = LAmount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = sptamount(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = LAmount.Replace("-", "")
                                        End If
                                    Else
                                        If LAmount.Contains("=") Then
                                            Dim sptamount() = LAmount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = sptamount(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = LAmount
                                        End If

                                    End If
                                End If
                                nod += 1
                            Next
                        Catch ex As Exception
                        End Try

                        Try
                            ' ArrayList.Contains compares with Equals, so only a ledger named
                            ' exactly "Cash", in that case, matches; "Cash in Hand" or "cash" do
                            ' not. Rows are only ever appended, so the last flg rows are exactly
                            ' this voucher's rows. While CapitalVouchersWithCash is True the test
                            ' turns round: the vouchers without cash are removed.
                            If VchList.Contains("Cash") <> CapitalVouchersWithCash Then
                                ' n is a copy of flg, and each pass removes whatever row is now
                                ' last. With ten rows and flg at 3, indexes 9, 8 and 7 are
                                ' removed. A voucher with no entries still has its one row and an
                                ' empty VchList, so it counts as a voucher without cash.
                                Dim n As Integer = flg
                                For i = 1 To n
                                    DGV_DisplayExt.Rows.RemoveAt(DGV_DisplayExt.Rows.Count - 1)
                                Next
                            End If
                        Catch ex As Exception
                        End Try


                    Next
                Catch ex As Exception
                    MessageBox.Show("Error reading " & Ledger & " Transactions: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Try
            Next
            Try
                ' This pass runs once over every row gathered from all ledgers. countRows is one
                ' less than the row count, so an empty grid skips the loop. Cell 4 first loses its
                ' minus signs. Then, like cell 5, it loses every character other than a digit or a
                ' point, so "₹ 1,23,456.00" becomes "123456.00". After this, only the column shows
                ' whether an amount was negative.
                Dim countRows As Integer = DGV_DisplayExt.Rows.Count - 1
                For ksk As Integer = 0 To countRows
                    If DGV_DisplayExt.Rows(ksk).Cells(4).Value Is Nothing = False Then
                        DGV_DisplayExt.Rows(ksk).Cells(4).Value = DGV_DisplayExt.Rows(ksk).Cells(4).Value.ToString().Replace("-", "")
                        ' The cell value is read into a String. An empty result compares equal to
                        ' Nothing and is written back unchanged.
                        Dim AMT As String = DGV_DisplayExt.Rows(ksk).Cells(4).Value
                        If AMT = Nothing Then
                        Else
                            ' For Each walks the string that AMT held when the loop began, so
                            ' reassigning AMT inside the loop does not disturb the walk. Each
                            ' Replace removes every copy of that character at once.
                            For Each c In AMT
                                Select Case c
                                    Case "."c, "0"c To "9"c
                                    Case Else
                                        AMT = AMT.Replace(c, String.Empty)
                                End Select
                            Next
                        End If
                        DGV_DisplayExt.Rows(ksk).Cells(4).Value = AMT


                    End If

                    ' Cell 5 gets the same filter without a separate minus step, because the
                    ' filter drops "-" anyway.
                    If DGV_DisplayExt.Rows(ksk).Cells(5).Value Is Nothing = False Then
                        Dim AMTracct As String = DGV_DisplayExt.Rows(ksk).Cells(5).Value
                        If AMTracct = Nothing Then
                        Else
                            For Each crds In AMTracct
                                Select Case crds
                                    Case "."c, "0"c To "9"c
                                    Case Else
                                        AMTracct = AMTracct.Replace(crds, String.Empty)
                                End Select
                            Next
                        End If
                        DGV_DisplayExt.Rows(ksk).Cells(5).Value = AMTracct
                    End If
                Next
            Catch ex As Exception
            End Try

            DGV_DisplayExt.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_DisplayExt.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            ' GFName is the key for the sheet name: the with-cash run uses "CashCrInCapitalAcct"
            ' and the plain run uses "CrCapitalAccounts". Both sheet-writing branches below look
            ' it up in ListOfSheetNames.
            GlobalVariable1.GFName = If(CapitalVouchersWithCash, "CashCrInCapitalAcct", "CrCapitalAccounts")

            If DGV_DisplayExt.RowCount = 0 Then

                GlobalVariable1.EndProgressBar()
                Try
                    ' Worksheets.Add with only its second argument places the new sheet after the
                    ' active one and makes it active. Every ActiveSheet call that follows
                    ' therefore works on the new sheet. If the name lookup or the rename throws,
                    ' the sheet keeps the name Excel gave it.
                    Dim sheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                    Dim SName As String = GlobalVariable1.GFName
                    Try
                        SheetFileName = GlobalVariable1.ListOfSheetNames(SName)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
                    Catch ex As Exception
                    End Try
                    ' The whole sheet is selected and cleared. That selection is still current
                    ' when Bold is set, so bold applies to every cell, not only to the message in
                    ' A1.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()

                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True

                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                Catch ex As Exception
                End Try
                ' Exit Sub returns from inside the outer Try, so on this path the temporary XML
                ' file is not deleted and EmpRow is not called.
                Exit Sub
            End If

            ' Uses the same placement and naming as the empty case: a new sheet goes right after
            ' the active one and is renamed through ListOfSheetNames when the lookup succeeds.
            Dim ws = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim SNN As String = GlobalVariable1.GFName
            Try
                SheetFileName = GlobalVariable1.ListOfSheetNames(SNN)
                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName

            Catch ex As Exception
            End Try
            Try
                GlobalVariable1.Delimiters()
            Catch ex As Exception
            End Try
            Dim col As Integer
            ' Row 1 takes each grid column's HeaderText, so grid column n lands in sheet column
            ' n+1. The two amount cells, 4 and 5, therefore end up in columns E and F.
            For col = 0 To DGV_DisplayExt.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, col + 1) = DGV_DisplayExt.Columns(col).HeaderText.ToString
            Next col
            Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            With xlWorkSheet
                .Range("A1", misValue).EntireRow.Font.bold = True
                ' Leaving out header text means the clipboard holds only data rows. Pasted at A3,
                ' they leave row 2 blank between the header and the data. The text passes through
                ' the system clipboard and replaces whatever the user had copied there.
                DGV_DisplayExt.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_DisplayExt.SelectAll()
                ' GetClipboardContent builds tab-separated text from the cells chosen by
                ' SelectAll. The earlier cleanup leaves amount cells as digits and a point, so
                ' Excel can read them as numbers when they are pasted.
                Dim s As String = TryCast(DGV_DisplayExt.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(s, TextDataFormat.UnicodeText)
                Globals.ThisAddIn.Application.ActiveSheet.Range("A3").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Paste()
            End With
            ' The local interop reference is handed to releaseObject1 after use. Every step below
            ' reaches the sheet afresh through ActiveSheet.
            releaseObject1(xlWorkSheet)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            ' With row 2 selected, freezing panes keeps row 1, the header, in view while
            ' scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            Dim sqwed As Object
            ' After the autofit, each used column is selected in turn. Any column wider than 80 is
            ' capped at 80 and set to wrap, so long names or narrations grow taller instead of
            ' wider. A column autofitted to 120 ends at 80 with wrapped text.
            For sqwed = 0 To (Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count) - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, sqwed + 1).entirecolumn.select
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, sqwed + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, sqwed + 1).select
            Next
            Try
                ' Selecting A2 and then its entire column right-aligns column A, overriding the
                ' left alignment set for it earlier. Application.Cells refers to the active sheet,
                ' so columns D, E and F are right-aligned the same way.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 4).EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 5).EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 6).EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 1).select()

            Catch ex As Exception
            End Try

            Try
                ' E:F are the two amount columns and get the workbook's "Comma" number style. If
                ' setting the style fails, the error is swallowed and the columns keep their
                ' current format.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"

            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            GlobalVariable1.EndProgressBar()
            Try
                ' The test_Db.XML file that the parse fallback may have loaded is deleted here,
                ' and only if it exists.
                If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try
            FreezeHeaderRow()

            Try
                ' HormoniseColName runs after all layout steps, once the header row and data are
                ' on the sheet.
                GlobalVariable1.HormoniseColName()
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
        Catch ex As Exception
            ' Errors that escape every inner handler end here, with no message shown. Both Excel
            ' settings switched off at the start are turned back on.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
        Try
            ' EmpRow runs after a normal finish and after the outer Catch, but not after either
            ' Exit Sub above.
            EmpRow()
        Catch ex As Exception
        End Try
    End Sub

    ' True only while CashCreditsInCapitalAccount runs.
    Dim CapitalVouchersWithCash As Boolean = False

    ''' <summary>
    ''' The capital-account vouchers that do post to Cash, on a "CashCrInCapitalAcct" sheet: the
    ''' without-cash listing with its cash test turned round.
    ''' </summary>
    Private Sub CashCreditsInCapitalAccount()
        ' The flag is set before the shared routine runs, and Finally clears it even if an
        ' exception escapes, so a later plain run again keeps vouchers without cash. Both runs use
        ' the same ledger list and grid; only the cash test and the sheet name differ.
        CapitalVouchersWithCash = True
        Try
            CreditsCapitalAccountWithoutCash()
        Finally
            CapitalVouchersWithCash = False
        End Try
    End Sub
End Class
