' Requests voucher data for each ledger in Ary_BadDebtorsLedgers and lays it out on a new Excel
' sheet named through ListOfSheetNames. For each ledger, the name is escaped for XML, placed with
' the two picked dates into an export request, and stored in GlobalVariable1.RequestXML just
' before the argument-less Response_TallyRequest call. The reply has accented letters put back and
' line-break and quote entities stripped. It is then parsed so that each ledger entry of a voucher
' becomes a row of DGV_DisplayExt. After all ledgers, amount cells are cut to digits and dots, and
' the grid is pasted through the clipboard onto the sheet and formatted.
#Region "Imports"
Imports System.IO
Imports System.Management
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Drawing.Color
Imports Microsoft.Win32
Imports System.Data.OleDb
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Xml
#End Region


Partial Public Class Frm_LedgerScrutiny_3
    Inherits System.Windows.Forms.Form
    Private Sub BadDebtors()
        ' Screen updating and alerts stay off for the sheet work below.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' Only the outer handler near the end turns DisplayAlerts back on. ScreenUpdating comes
        ' back only there and on the connection-error exit, so a normal finish leaves both off.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' The grid is unbound before Rows.Clear, because a DataGridView throws when rows are
        ' cleared while it is data-bound.
        DGV_DisplayExt.DataSource = Nothing
        DGV_DisplayExt.Rows.Clear()

        Try
            ' StartProgressBar1 is called once, before the loop. EndProgressBar is called after
            ' every ledger's request, on the empty-response skip, on the connection error, and
            ' again before the sheet is finished.
            GlobalVariable1.StartProgressBar1()

            ' response carries one ledger's reply through each stage in turn: character repair,
            ' the HttpReplace calls, entity removal, the character 5 swap and parsing.
            Dim response As String = Nothing
            ' RequestXML is cleared here and rebuilt for every ledger just before
            ' Response_TallyRequest is called.
            GlobalVariable1.RequestXML = Nothing


            ' Each chosen ledger is fetched in its own request. Rows from all ledgers build up in
            ' one grid and end on one sheet.
            For Each Str As Object In Ary_BadDebtorsLedgers
                ' Ledger is not declared in this method, so each pass overwrites that member.
                ' After the loop it keeps the escaped name of the last ledger handled. Items are
                ' typed Object, so ToString gives the name text.
                Ledger = Str.ToString
                ' Each check below runs in turn, so every listed character found is replaced. "&"
                ' must become "&amp;" for the request below to stay well-formed XML. Double quotes
                ' are removed because the name is wrapped in quote characters inside CHILDOF.
                If Ledger.Contains("&") Then

                    Try
                        ' This replacement has to run before the accented-letter replacements
                        ' below. If it ran after them, the "&" at the start of each inserted
                        ' reference would itself be escaped. &#194; would then become &amp;#194;,
                        ' and the literal text would be sent instead of the letter.
                        Ledger = Ledger.Replace("&", "&amp;")
                    Catch ex As Exception
                    End Try
                End If
                If Ledger.Contains("""") Then

                    Try
                        ' Removing the quotes changes the name that is requested, so a ledger
                        ' saved as 12" Pipes is asked for as 12 Pipes.
                        Ledger = Ledger.Replace("""", "")
                    Catch ex As Exception
                    End Try
                End If
                ' Each accented letter below becomes a decimal numeric character reference holding
                ' its code point. Â has code point 194, so "Âb Traders" is sent as "&#194;b
                ' Traders". The reply repair further down searches Ledger for these same
                ' references.
                If Ledger.Contains("Â") Then
                    Try
                        Ledger = Ledger.Replace("Â", "&#194;")
                    Catch ex As Exception
                    End Try
                End If
                ' Letters beyond the Latin-1 range are handled the same way with larger numbers. Ĉ
                ' has code point 264 and is sent as &#264;.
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
                ' The lower-case letters follow. For the Latin-1 letters each number is 32 above
                ' its capital, so Ê is 202 and ê is 234. For the others it is one above, so Ĉ is
                ' 264 and ĉ is 265.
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
                ' The Else on this last check assigns Ledger to itself, so a name without ẑ leaves
                ' with whatever the earlier checks made of it.
                If Ledger.Contains("ẑ") Then
                    Try
                        Ledger = Ledger.Replace("ẑ", "&#7825;")
                    Catch ex As Exception

                    End Try

                Else
                    Ledger = Ledger
                End If

                ' Any exception that escapes the handlers inside this block, such as a failure
                ' while building the request or in Response_TallyRequest, lands in the handler
                ' below, which ends the whole method. Ledgers not yet requested are then skipped,
                ' no sheet is written, and EmpRow and AutoFilter do not run.
                Try

                    ' Dates are sent as day/month/year without zero padding, so day 5 of month 3
                    ' is sent as 5/3 followed by the year. Both dates and the ledger name are
                    ' wrapped in literal quote characters (Chr(34)) inside their elements.
                    GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>Vouchers of Party</ID></HEADER><BODY><DESC><STATICVARIABLES><EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=""Date"">" & Chr(34) & Dtp_StartDate_Ext.Value.Day & "/" & Dtp_StartDate_Ext.Value.Month & "/" & Dtp_StartDate_Ext.Value.Year & Chr(34) & "</SVFROMDATE><SVTODATE TYPE=""Date"">" & Chr(34) & Dtp_EndDate_Ext.Value.Day & "/" & Dtp_EndDate_Ext.Value.Month & "/" & Dtp_EndDate_Ext.Value.Year & Chr(34) & "</SVTODATE></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No""><TYPE>VOUCHERS:LEDGER</TYPE><CHILDOF>" & Chr(34) & Ledger & Chr(34) & "</CHILDOF><FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"

                    response = Nothing
                    ' The request travels through GlobalVariable1.RequestXML, set just above. This
                    ' call takes no argument.
                    response = GlobalVariable1.Response_TallyRequest()

                    ' If Response_TallyRequest returned Nothing, the first Replace in whichever
                    ' branch runs throws. The handlers here swallow that exception, so response
                    ' stays Nothing and the empty check further down skips this ledger.
                    Try
                        ' This block runs after the request is built because it checks Ledger for
                        ' the entity it was given above. Every "?" and every placeholder character
                        ' anywhere in the response becomes that one letter, not only those inside
                        ' the ledger name. With no match, every "?" in the response is removed.
                        If Ledger.Contains("&#194;") Then
                            ' Only the first entity matched in this chain's order is used. A name
                            ' holding both Ê and â contains &#202; and &#226;. Because &#202; is
                            ' tested first, every "?" and placeholder becomes Ê, even where â
                            ' stood.
                            Try
                                response = response.Replace("?", "Â")
                            Catch ex As Exception

                            End Try
                            Try
                                ' The placeholder is replaced after "?", so a reply carrying
                                ' either form of the lost letter ends with the same letter in both
                                ' places.
                                response = response.Replace("�", "Â")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#264;") Then
                            Try
                                response = response.Replace("?", "Ĉ")
                            Catch ex As Exception

                            End Try
                            Try
                                response = response.Replace("�", "Ĉ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#202;") Then
                            Try
                                response = response.Replace("?", "Ê")
                            Catch ex As Exception

                            End Try
                            Try
                                response = response.Replace("�", "Ê")
                            Catch ex As Exception

                            End Try

                        ElseIf Ledger.Contains("&#284;") Then
                            Try
                                response = response.Replace("?", "Ĝ")
                            Catch ex As Exception

                            End Try
                            Try
                                response = response.Replace("�", "Ĝ")
                            Catch ex As Exception

                            End Try

                        ElseIf Ledger.Contains("&#292;") Then
                            Try
                                response = response.Replace("?", "Ĥ")
                            Catch ex As Exception

                            End Try
                            Try
                                response = response.Replace("�", "Ĥ")
                            Catch ex As Exception

                            End Try

                        ElseIf Ledger.Contains("&#206;") Then
                            Try
                                response = response.Replace("?", "Î")
                            Catch ex As Exception

                            End Try
                            Try
                                response = response.Replace("�", "Î")
                            Catch ex As Exception

                            End Try

                        ElseIf Ledger.Contains("&#308;") Then
                            Try
                                response = response.Replace("?", "Ĵ")
                            Catch ex As Exception

                            End Try
                            Try
                                response = response.Replace("�", "Ĵ")
                            Catch ex As Exception

                            End Try

                        ElseIf Ledger.Contains("&#212;") Then
                            Try
                                response = response.Replace("?", "Ô")
                            Catch ex As Exception

                            End Try
                            Try
                                response = response.Replace("�", "Ô")
                            Catch ex As Exception

                            End Try

                        ElseIf Ledger.Contains("&#348;") Then
                            Try
                                response = response.Replace("?", "Ŝ")
                            Catch ex As Exception

                            End Try
                            Try
                                response = response.Replace("�", "Ŝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#219;") Then
                            Try
                                response = response.Replace("?", "Û")
                            Catch ex As Exception

                            End Try
                            Try
                                response = response.Replace("�", "Û")
                            Catch ex As Exception

                            End Try

                        ElseIf Ledger.Contains("&#372;") Then
                            Try
                                response = response.Replace("?", "Ŵ")
                            Catch ex As Exception

                            End Try
                            Try
                                response = response.Replace("�", "Ŵ")
                            Catch ex As Exception

                            End Try

                        ElseIf Ledger.Contains("&#374;") Then
                            Try
                                response = response.Replace("?", "Ŷ")
                            Catch ex As Exception

                            End Try
                            Try
                                response = response.Replace("�", "Ŷ")
                            Catch ex As Exception

                            End Try

                        ElseIf Ledger.Contains("&#7824;") Then
                            Try
                                response = response.Replace("?", "Ẑ")
                            Catch ex As Exception

                            End Try
                            Try
                                response = response.Replace("�", "Ẑ")
                            Catch ex As Exception

                            End Try

                        ElseIf Ledger.Contains("&#226;") Then
                            Try
                                response = response.Replace("?", "â")
                            Catch ex As Exception

                            End Try
                            Try
                                response = response.Replace("�", "â")
                            Catch ex As Exception

                            End Try


                        ElseIf Ledger.Contains("&#265;") Then
                            Try
                                response = response.Replace("?", "ĉ")
                            Catch ex As Exception

                            End Try
                            Try
                                response = response.Replace("�", "ĉ")
                            Catch ex As Exception

                            End Try

                        ElseIf Ledger.Contains("&#234;") Then
                            Try
                                response = response.Replace("?", "ê")
                            Catch ex As Exception

                            End Try
                            Try
                                response = response.Replace("�", "ê")
                            Catch ex As Exception

                            End Try


                        ElseIf Ledger.Contains("&#285;") Then
                            Try
                                response = response.Replace("?", "ĝ")
                            Catch ex As Exception

                            End Try
                            Try
                                response = response.Replace("�", "ĝ")
                            Catch ex As Exception

                            End Try


                        ElseIf Ledger.Contains("&#293;") Then
                            Try
                                response = response.Replace("?", "ĥ")
                            Catch ex As Exception

                            End Try
                            Try
                                response = response.Replace("�", "ĥ")
                            Catch ex As Exception

                            End Try

                        ElseIf Ledger.Contains("&#238;") Then
                            Try
                                response = response.Replace("?", "î")
                            Catch ex As Exception

                            End Try
                            Try
                                response = response.Replace("�", "î")
                            Catch ex As Exception

                            End Try

                        ElseIf Ledger.Contains("&#309;") Then
                            Try
                                response = response.Replace("?", "ĵ")
                            Catch ex As Exception

                            End Try
                            Try
                                response = response.Replace("�", "ĵ")
                            Catch ex As Exception

                            End Try


                        ElseIf Ledger.Contains("&#244;") Then
                            Try
                                response = response.Replace("?", "ô")
                            Catch ex As Exception

                            End Try
                            Try
                                response = response.Replace("�", "ô")
                            Catch ex As Exception

                            End Try

                        ElseIf Ledger.Contains("&#349;") Then
                            Try
                                response = response.Replace("?", "ŝ")
                            Catch ex As Exception

                            End Try
                            Try
                                response = response.Replace("�", "ŝ")
                            Catch ex As Exception

                            End Try


                        ElseIf Ledger.Contains("&#251;") Then
                            Try
                                response = response.Replace("?", "û")
                            Catch ex As Exception

                            End Try
                            Try
                                response = response.Replace("�", "û")
                            Catch ex As Exception

                            End Try


                        ElseIf Ledger.Contains("&#373;") Then
                            Try
                                response = response.Replace("?", "ŵ")
                            Catch ex As Exception

                            End Try
                            Try
                                response = response.Replace("�", "ŵ")
                            Catch ex As Exception

                            End Try

                        ElseIf Ledger.Contains("&#375;") Then
                            Try
                                response = response.Replace("?", "ŷ")
                            Catch ex As Exception

                            End Try
                            Try
                                response = response.Replace("�", "ŷ")
                            Catch ex As Exception

                            End Try


                        ElseIf Ledger.Contains("&#7825;") Then
                            Try
                                response = response.Replace("?", "ẑ")
                            Catch ex As Exception

                            End Try
                            Try
                                response = response.Replace("�", "ẑ")
                            Catch ex As Exception

                            End Try
                        Else
                            ' This branch has no Try of its own, so a Nothing response is caught
                            ' by the handler just below. It leaves any placeholder characters in
                            ' place. For example, narration text "Paid?" becomes "Paid".
                            response = response.Replace("?", "")
                        End If
                    Catch ex As Exception

                    End Try
                    Try
                        ' HttpReplace takes no arguments and its result is not kept, so it cannot
                        ' change the local response. It is called here and again right after this
                        ' block, so a ledger whose request succeeds reaches it twice.
                        Call GlobalVariable1.HttpReplace()
                    Catch ex As Exception

                    End Try

                Catch ex As Exception
                    ' This exit leaves rows from earlier ledgers in the grid and writes no sheet.
                    ' Only ScreenUpdating is restored before leaving; DisplayAlerts stays off.
                    GlobalVariable1.EndProgressBar()
                    MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try
                Try
                    Call GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try

                GlobalVariable1.EndProgressBar()
                ' Ledger is shown here in its escaped form, so a name with "&" shows "&amp;".
                Call WINCER_PF.processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")


                ' For a String, comparing with Nothing is also true for "". Only this ledger is
                ' skipped; the next one is requested.
                If response = Nothing Then
                    GlobalVariable1.EndProgressBar()
                    Continue For
                End If

                Try

                    Dim input As String = response
                    ' Encoded line breaks and &quot; entities are removed before parsing, so
                    ' narration line breaks and quotes do not reach the grid.
                    Dim pattern As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    ' The alternation lists &#13;&#10; first, so a CR LF pair is removed as one
                    ' match. For example, "Paid&#13;&#10;cash" becomes "Paidcash", with no space
                    ' left between the words.
                    Dim result As String = pattern.Replace(input, "")
                    response = result

                Catch ex As Exception
                End Try

                Try
                    ' Character 5 is not allowed in XML 1.0, so it is replaced before parsing.
                    response = response.Replace(Chr(5), " ")
                Catch ex As Exception
                End Try

                Try

                    Dim xmlDoc = New XmlDocument()

                    ' If the cleaned text still fails to parse, the response is handed to
                    ' GetNewXMLFile and test_Db.XML in the add-in folder is loaded instead. That
                    ' file is deleted near the end only when rows were found.
                    Try
                        ' StringReader lets XmlDocument parse the reply straight from memory
                        ' without writing a file first.
                        xmlDoc.Load(New StringReader(response))
                    Catch ex As Exception
                        Call GetNewXMLFile(response)
                        ' If this second Load also fails, the exception goes to the handler around
                        ' all parsing for this ledger, which ignores it. The ledger then adds no
                        ' rows and the loop moves on to the next one.
                        xmlDoc.Load(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                    End Try

                    ' This path is absolute from the document root. A response without VOUCHER
                    ' nodes there adds no rows for this ledger.
                    Dim node As XmlNodeList = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")

                    ' An exception that escapes the handlers inside this loop ends it. The
                    ' remaining vouchers of this ledger are dropped, while rows already added
                    ' stay.
                    For Each sal As XmlNode In node


                        Dim InnerText1 As String = ""
                        Dim InnerText2 As String = ""
                        Dim InnerText3 As String = ""
                        ' InnerText4 starts as Nothing, so a voucher without DATE gets an empty
                        ' date cell rather than an error.
                        Dim InnerText4 As String = Nothing


                        ' The three fields are read in order, so a missing VOUCHERTYPENAME also
                        ' leaves VOUCHERNUMBER empty even when it is present. If DATE is missing,
                        ' all three stay empty.
                        Try
                            ' The names passed to SelectSingleNode are relative, so only direct
                            ' children of this VOUCHER match. A missing child returns Nothing, and
                            ' reading its InnerText throws.
                            InnerText1 = sal.SelectSingleNode("DATE").InnerText
                            InnerText2 = sal.SelectSingleNode("VOUCHERTYPENAME").InnerText
                            InnerText3 = sal.SelectSingleNode("VOUCHERNUMBER").InnerText


                        Catch ex As Exception

                        End Try

                        Try
                            ' DATE is read as eight characters, year then month then day. Day "05"
                            ' and month "03" give "05", then getMonthName("03"), then the year,
                            ' separated by spaces. The CDate value is overwritten on the next
                            ' line, so both this path and the handler below store the same text. A
                            ' DATE shorter than eight characters makes the handler throw as well.
                            ' The handler around all vouchers then drops the rest of this ledger's
                            ' vouchers.
                            If InnerText1 IsNot Nothing AndAlso InnerText1 <> "" Then
                                InnerText4 = CDate(InnerText1.Substring(6, 2) & "/" & InnerText1.Substring(4, 2) & "/" & InnerText1.Substring(0, 4))
                                ' getMonthName receives the two-digit month with its leading zero,
                                ' such as "03", not a number.
                                InnerText4 = InnerText1.Substring(6, 2) & " " & getMonthName(InnerText1.Substring(4, 2)) & " " & InnerText1.Substring(0, 4)
                            End If


                        Catch ex As Exception
                            InnerText4 = InnerText1.Substring(6, 2) & " " & getMonthName(InnerText1.Substring(4, 2)) & " " & InnerText1.Substring(0, 4)
                        End Try


                        ' ColumnCount must be set before Rows.Add on the first voucher, because a
                        ' DataGridView refuses to add a row while it has no columns, and after the
                        ' unbind and clear at the top it may have none. Columns added through
                        ' ColumnCount start with empty HeaderText. Setting the same count again on
                        ' later passes leaves the six columns as they are.
                        Try
                            DGV_DisplayExt.Refresh()
                            ' There are six columns: 0 date, 1 ledger, 2 voucher type, 3 voucher
                            ' number, 4 negative amounts, 5 other amounts.
                            DGV_DisplayExt.ColumnCount = 6
                        Catch ex As Exception

                        End Try

                        DGV_DisplayExt.Rows.Add()

                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = InnerText4
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = InnerText2
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = InnerText3

                        ' A voucher with none of the three entry lists keeps only the one row with
                        ' date, type and number, and its ledger and amount cells stay empty.
                        Dim node1 As XmlNodeList = sal.SelectNodes("LEDGERENTRIES.LIST")
                        ' One counter is shared by all three entry lists of a voucher. The first
                        ' entry found fills the row already added with the voucher fields. Every
                        ' later entry, in any of the three lists, gets a new row that repeats the
                        ' date, type and number. For example, a voucher with two ledger entries
                        ' and one inventory allocation gives three rows.
                        Dim line As Integer = 0

                        For Each sal1 As XmlNode In node1
                            ' line is 0 only for the first entry of this voucher, so this branch
                            ' fills the row added above instead of adding another.
                            If line = 0 Then
                                Dim l_LdName As String = ""
                                Dim Amt As String = ""
                                Try
                                    ' If LEDGERNAME is missing, the handler skips AMOUNT as well,
                                    ' leaving both empty. If only AMOUNT is missing, Amt stays "",
                                    ' has no "-", and column 5 receives "".
                                    l_LdName = sal1.SelectSingleNode("LEDGERNAME").InnerText
                                    Amt = sal1.SelectSingleNode("AMOUNT").InnerText

                                Catch ex As Exception
                                End Try
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = l_LdName
                                ' Negative amounts go to column 4 and all others to column 5. Text
                                ' with "=" keeps only the part between the first and second "=".
                                ' For example, "... = -₹ 1,000.00" becomes "1,000.00", and the
                                ' comma is removed later. Without "=", "-500.00" becomes "500.00".
                                If Amt.Contains("-") Then
                                    If Amt.Contains("=") Then
                                        Dim amountParts() As String = Amt.Split(New Char() {CChar("=")})
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = amountParts(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amt.Replace("-", "")
                                    End If

                                Else
                                    ' Here the prefix removed is the currency sign with a space on
                                    ' each side. For example, "... = ₹ 200.00" keeps "200.00".
                                    ' Text with no "=" is stored as it came.
                                    If Amt.Contains("=") Then
                                        Dim amountParts() As String = Amt.Split(New Char() {CChar("=")})
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = amountParts(1).Replace(" ₹ ", "")
                                    Else
                                        ' Text without "=" keeps any currency sign or comma here.
                                        ' The digit filter that runs after all ledgers strips
                                        ' them, so "₹ 2,500.00" ends as "2500.00".
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amt
                                    End If

                                End If

                            Else
                                ' Every later entry gets its own new row, which repeats the
                                ' voucher's date, type and number so that each row on the sheet
                                ' carries them.
                                Try
                                    DGV_DisplayExt.Refresh()
                                    DGV_DisplayExt.ColumnCount = 6
                                Catch ex As Exception

                                End Try

                                DGV_DisplayExt.Rows.Add()

                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = InnerText4
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = InnerText2
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = InnerText3

                                Dim InnerText5 As String = ""
                                Dim InnerText6 As String = ""

                                Try
                                    InnerText5 = sal1.SelectSingleNode("LEDGERNAME").InnerText
                                    InnerText6 = sal1.SelectSingleNode("AMOUNT").InnerText

                                Catch ex As Exception

                                End Try

                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = InnerText5

                                ' The amount follows the same sign and "=" rules as the first
                                ' entry: it goes into column 4 when it contains "-" and into
                                ' column 5 otherwise.
                                If InnerText6.Contains("-") Then
                                    If InnerText6.Contains("=") Then
                                        Dim amountParts() As String = InnerText6.Split(New Char() {CChar("=")})
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = amountParts(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = InnerText6.Replace("-", "")
                                    End If

                                Else
                                    If InnerText6.Contains("=") Then
                                        Dim amountParts() As String = InnerText6.Split(New Char() {CChar("=")})
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = amountParts(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = InnerText6
                                    End If

                                End If


                            End If

                            ' The counter rises after every entry, even when its name or amount
                            ' could not be read. A blank first entry therefore still makes each
                            ' later one add a row.
                            line = line + 1

                        Next

                        ' A failure here stops only the remaining entries of this list; the
                        ' inventory allocations below are still read.
                        Try

                            ' Entries in this list are written as well as those from
                            ' LEDGERENTRIES.LIST above. Nothing here checks whether the same
                            ' ledger appears in both.
                            Dim sNodeList2 As XmlNodeList = sal.SelectNodes("ALLLEDGERENTRIES.LIST")

                            For Each sal2 As XmlNode In sNodeList2

                                ' line is still 0 here only when the voucher had no
                                ' LEDGERENTRIES.LIST entries, so the first entry of this list
                                ' takes the voucher's own row.
                                If line = 0 Then
                                    Dim InnerText7 As String = ""
                                    Dim InnerText8 As String = ""

                                    Try
                                        InnerText7 = sal2.SelectSingleNode("LEDGERNAME").InnerText
                                        InnerText8 = sal2.SelectSingleNode("AMOUNT").InnerText

                                    Catch ex As Exception

                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = InnerText7
                                    If InnerText8.Contains("-") Then
                                        If InnerText8.Contains("=") Then
                                            Dim amountParts() As String = InnerText8.Split(New Char() {CChar("=")})
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = amountParts(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = InnerText8.Replace("-", "")
                                        End If

                                    Else
                                        If InnerText8.Contains("=") Then
                                            Dim amountParts() As String = InnerText8.Split(New Char() {CChar("=")})
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = amountParts(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = InnerText8
                                        End If

                                    End If
                                Else
                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 6
                                    Catch ex As Exception

                                    End Try

                                    DGV_DisplayExt.Rows.Add()

                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = InnerText4
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = InnerText2
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = InnerText3

                                    Dim InnerText9 As String = ""
                                    Dim InnerText10 As String = ""


                                    Try


                                        InnerText9 = sal2.SelectSingleNode("LEDGERNAME").InnerText
                                        InnerText10 = sal2.SelectSingleNode("AMOUNT").InnerText

                                    Catch ex As Exception

                                    End Try

                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = InnerText9

                                    If InnerText10.Contains("-") Then
                                        If InnerText10.Contains("=") Then
                                            Dim amountParts() As String = InnerText10.Split(New Char() {CChar("=")})
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = amountParts(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = InnerText10.Replace("-", "")
                                        End If

                                    Else
                                        If InnerText10.Contains("=") Then
                                            Dim amountParts() As String = InnerText10.Split(New Char() {CChar("=")})
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = amountParts(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = InnerText10
                                        End If

                                    End If
                                End If
                                line = line + 1
                            Next

                        Catch ex As Exception

                        End Try

                        Try
                            ' The path reaches only allocations nested under inventory entries. An
                            ' inventory entry with no ACCOUNTINGALLOCATIONS.LIST adds no row.
                            Dim rNodeList3 As XmlNodeList = sal.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")

                            For Each sal3 As XmlNode In rNodeList3

                                ' This branch runs only when neither earlier list had any entry
                                ' for this voucher.
                                If line = 0 Then

                                    Dim InnerText11 As String = ""
                                    Dim InnerText12 As String = ""

                                    Try


                                        InnerText11 = sal3.SelectSingleNode("LEDGERNAME").InnerText
                                        InnerText12 = sal3.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try

                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = InnerText11

                                    If InnerText12.Contains("-") Then
                                        If InnerText12.Contains("=") Then
                                            Dim amountParts() As String = InnerText12.Split(New Char() {CChar("=")})
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = amountParts(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = InnerText12.Replace("-", "")
                                        End If

                                    Else
                                        If InnerText12.Contains("=") Then
                                            Dim amountParts() As String = InnerText12.Split(New Char() {CChar("=")})
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = amountParts(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = InnerText12
                                        End If

                                    End If



                                Else
                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 6
                                    Catch ex As Exception

                                    End Try

                                    DGV_DisplayExt.Rows.Add()

                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = InnerText4
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = InnerText2
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = InnerText3

                                    Dim InnerText13 As String = ""
                                    Dim InnerText14 As String = ""

                                    Try


                                        InnerText13 = sal3.SelectSingleNode("LEDGERNAME").InnerText
                                        InnerText14 = sal3.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try


                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = InnerText13

                                    If InnerText14.Contains("-") Then
                                        If InnerText14.Contains("=") Then
                                            Dim amountParts() As String = InnerText14.Split(New Char() {CChar("=")})
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = amountParts(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = InnerText14.Replace("-", "")
                                        End If
                                    Else
                                        If InnerText14.Contains("=") Then
                                            Dim amountParts() As String = InnerText14.Split(New Char() {CChar("=")})
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = amountParts(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = InnerText14
                                        End If


                                    End If

                                End If
                                line = line + 1
                            Next
                        Catch ex As Exception

                        End Try

                    Next

                Catch ex As Exception

                End Try
            Next


            Try
                ' Every debit and credit cell is reduced to digits and dots only, so "1,234.50"
                ' becomes "1234.50". Signs, commas, currency signs and letters are all dropped.
                ' Each Replace removes every copy of a character, and the loop walks the text as
                ' it stood before any removal.
                For i = 0 To DGV_DisplayExt.Rows.Count - 1
                    If DGV_DisplayExt.Rows(i).Cells(4).Value IsNot Nothing Then
                        DGV_DisplayExt.Rows(i).Cells(4).Value = DGV_DisplayExt.Rows(i).Cells(4).Value.ToString.Replace("-", "")
                        ' Assigning the cell's Object value to a String converts it. For a String,
                        ' "<> Nothing" is false for "" too, so empty cells skip the filter and are
                        ' written back as "".
                        Dim input As String = DGV_DisplayExt.Rows(i).Cells(4).Value
                        If input <> Nothing Then
                            For Each c As Char In input

                                Select Case c
                                    ' A dot is kept wherever it stands, so "Rs.500" becomes ".500"
                                    ' and "1.234.50" keeps both dots.
                                    Case "0"c To "9"c, "."c

                                    Case Else
                                        input = input.Replace(c, String.Empty)
                                End Select

                            Next
                        End If

                        ' The cell now holds the filtered text, still a String and not a number.
                        DGV_DisplayExt.Rows(i).Cells(4).Value = input
                    End If

                    ' Column 5 gets no separate hyphen removal first, but the filter below drops
                    ' "-" anyway, so the result is the same.
                    If DGV_DisplayExt.Rows(i).Cells(5).Value IsNot Nothing Then
                        Dim input As String = DGV_DisplayExt.Rows(i).Cells(5).Value
                        If input <> Nothing Then
                            For Each c As Char In input

                                Select Case c
                                    Case "0"c To "9"c, "."c

                                    Case Else
                                        input = input.Replace(c, String.Empty)
                                End Select

                            Next
                        End If

                        DGV_DisplayExt.Rows(i).Cells(5).Value = input
                    End If

                Next
            Catch ex As Exception

            End Try

            ' Only the grid's display changes here; the sheet's alignment is set separately after
            ' the paste.
            DGV_DisplayExt.Columns(4).DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
            DGV_DisplayExt.Columns(5).DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
            ' GFName is set before both branches, so it holds "BadDebtors" whether or not rows
            ' were found.
            GlobalVariable1.GFName = "BadDebtors"
            ' With no rows, the sheet holds only "No Records Found". The method then ends before
            ' EmpRow and AutoFilter run.
            If DGV_DisplayExt.RowCount = 0 Then

                GlobalVariable1.EndProgressBar()
                Try
                    ' Adding a sheet makes it the active sheet, so every ActiveSheet call below
                    ' refers to the new sheet.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                    ' Both branches use the same base name, and the sheet is given whatever
                    ' ListOfSheetNames returns for it.
                    Dim getSheetName As String = "BadDebtors"
                    Try
                        ' If ListOfSheetNames or the rename fails, the sheet keeps the name Excel
                        ' gave it.
                        SheetFileName = GlobalVariable1.ListOfSheetNames(getSheetName)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName

                    Catch ex As Exception

                    End Try
                    ' The selection is the whole sheet, so the bold setting below applies to every
                    ' cell, not only A1.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    ' The message goes into A1 of the sheet just added, which the Add made active.
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True
                    ' Autofit widens column A to fit the message.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception

                End Try
                ' Leaving here also skips the outer handler, so ScreenUpdating and DisplayAlerts
                ' stay off as set at the start.
                Exit Sub
            Else
                ' Unlike the empty branch, this Add has no Try of its own. A failure goes to the
                ' outer handler, which restores screen updating and alerts, and EmpRow and
                ' AutoFilter still run.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim getSheetName1 As String = "BadDebtors"
                Try
                    SheetFileName = GlobalVariable1.ListOfSheetNames(getSheetName1)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName

                Catch ex As Exception

                End Try

                Try
                    ' Delimiters runs before the headers and the paste. A failure in it is ignored
                    ' and the paste goes ahead.
                    GlobalVariable1.Delimiters()
                Catch ex As Exception

                End Try

                ' Grid columns are zero-based and sheet cells one-based, so grid column 0 goes to
                ' A1 and column 5 to F1.
                For Je_Colm = 0 To DGV_DisplayExt.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, Je_Colm + 1) = DGV_DisplayExt.Columns(Je_Colm).HeaderText.ToString
                Next
                ' Because the sheet is typed as Object, the calls made on it are late-bound.
                Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim misValue As Object = System.Reflection.Missing.Value
                With xlWorkSheet

                    ' Missing.Value fills the optional second argument of Range.
                    .Range("A1", misValue).EntireRow.Font.Bold = True

                    ' The grid is copied without headers through the system clipboard, replacing
                    ' whatever it held. It is pasted at A3, below the headers in row 1 with row 2
                    ' left blank.
                    DGV_DisplayExt.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    ' SelectAll is needed because GetClipboardContent returns only the selected
                    ' cells.
                    DGV_DisplayExt.SelectAll()
                    ' The Unicode text form puts a tab between cells and a line break between
                    ' rows. Excel's Paste splits that text back into cells, so grid column 0 lands
                    ' in column A from row 3 down.
                    Dim result As String = TryCast(DGV_DisplayExt.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                    ' Only that text form is placed on the clipboard, so the paste brings plain
                    ' values without grid formatting.
                    System.Windows.Forms.Clipboard.SetText(result, TextDataFormat.UnicodeText)
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A3").Select()
                    ' Paste with no destination writes at the selection, which is why A3 is
                    ' selected first.
                    Globals.ThisAddIn.Application.ActiveSheet.Paste()
                End With
                ' The worksheet reference is released here. Later lines read ActiveSheet again.
                releaseObject1(xlWorkSheet)

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                ' This first Autofit sizes the columns to the pasted data before the alignments
                ' below are set.
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                ' These settings apply to the used range, from A1 to the last pasted cell. The
                ' header row is re-aligned further down.
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                ' Column A's left alignment is overridden by the right alignment set further down.
                ' The later setting wins.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                ' Freezing at row 2 keeps the header row in view while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                ' The header row is centered both ways and made bold, which overrides the left and
                ' top alignment set on the used range.
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                ' Autofit runs again after the header styling so the widths match the final
                ' contents.
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                ' Columns wider than 80 are capped at 80 and wrap their text instead.
                For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    ' The used range begins at A1, where the headers went, so i + 1 is the sheet
                    ' column number. With six columns the loop visits A through F.
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select
                    ' A column is capped only when it is wider than 80; one exactly 80 wide is
                    ' left unwrapped.
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select
                Next

                ' Column A (reached through A2) and columns D to F are right-aligned.
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    ' Application.Cells with no sheet refers to the active sheet, which is still
                    ' the new one. Grid column 3, the voucher number, is sheet column 4, which is
                    ' D.
                    Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 1).select()
                Catch ex As Exception

                End Try

                Try
                    ' Comma style is applied to the two amount columns, E and F.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select()
                    ' The style is applied to the entire columns, so the header cells in row 1
                    ' receive it as well.
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"

                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Select()


                GlobalVariable1.EndProgressBar()

                Try

                    ' The fallback XML file is removed here. The empty-result and early-exit paths
                    ' do not reach this line.
                    Dim filePath1 As String = GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\" & "test_Db.XML"
                    ' This is the same path the parse fallback loads, so the file is removed no
                    ' matter which ledger's reply produced it.
                    If File.Exists(filePath1) Then
                        File.Delete(filePath1)
                    End If
                Catch ex As Exception

                End Try

                ' FreezeHeaderRow has no Try here, so an exception from it goes to the outer
                ' handler, which turns screen updating and alerts back on. The freeze set above
                ' stays in place either way.
                Call GlobalVariable1.FreezeHeaderRow()

                Try

                    ' A failure in HormoniseColName is ignored, and the method goes on to select
                    ' A1.
                    Call GlobalVariable1.HormoniseColName()
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).select
            End If
        Catch ex As Exception
            ' This handler is the one place on the main path that restores both settings. Rows
            ' already in the grid stay there.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try

        ' EmpRow and AutoFilter run after a normal finish or a handled failure, but not after any
        ' Exit Sub above.
        Try
            ' A failure in EmpRow is ignored, so the AutoFilter step below still runs.
            EmpRow()
        Catch ex As Exception

        End Try

        Try
            ' Application.Range with no sheet refers to whichever sheet is active, which after the
            ' normal path is the new sheet. Selection.AutoFilter with no arguments then works from
            ' that selected cell.
            Globals.ThisAddIn.Application.Range("A1").Select()
            Globals.ThisAddIn.Application.Selection.AutoFilter()
        Catch ex As Exception

        End Try
    End Sub

End Class
