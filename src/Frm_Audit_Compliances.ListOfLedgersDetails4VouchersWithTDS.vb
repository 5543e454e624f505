' Gathers the vouchers of each expense ledger from Tally over XML, flattens their ledger entries
' into DGV_DisplayExt, and writes that grid to a new Excel sheet. For each ledger the steps run in
' a fixed order: escape the name for XML, send the request through the shared
' GlobalVariable1.RequestXML, repair and parse the reply, add one row per entry, then drop the
' voucher's rows if its "tds" test fails. Only after every ledger has been tried are parent and
' primary group looked up over ODBC, amounts reduced to digits and the grid pasted onto the sheet.
' The class field KeepVouchersWithTDS decides which vouchers the test keeps, and
' ListOfLedgersDetails4VouchersWithOutTDS flips it for one run.
Imports System.IO
Imports System.IO.Path
Imports System.Net.Mail
Imports System.Xml
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Tools.Excel
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Win32.TaskScheduler
Imports Microsoft.VisualBasic.Strings
Imports System.Text.RegularExpressions
Imports T_CAAT.PRISAREX_PF
Partial Public Class Frm_Audit_Compliances
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' For each expense ledger, this fetches a year's vouchers from Tally and flattens every ledger
    ''' entry into a row of DGV_DisplayExt. It keeps only vouchers that post to a ledger whose name
    ''' contains "tds". It can fill in parent and primary group, then pastes the grid onto a new
    ''' formatted worksheet. Small failures are swallowed; a ledger whose vouchers fail and a
    ''' failed sheet build show a message.
    ''' </summary>
    Private Sub ListOfLedgersDetails4VouchersWithTDS()
        Dim prevReqXML As String
        ' Screen updates and alert prompts stay off while sheets are added and renamed and columns
        ' are deleted below. Only the connection-failure exit in this method turns ScreenUpdating
        ' back on.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' The grid is emptied once per run, not once per ledger, so rows from every ledger pile up
        ' in it and are pasted together at the end. Rows are added by hand below, which a
        ' DataGridView bound to a DataSource does not allow, so the binding is dropped.
        DGV_DisplayExt.Rows.Clear()
        DGV_DisplayExt.DataSource = Nothing
        Try
            GlobalVariable1.StartProgressBar1()
            prevReqXML = Nothing
            GlobalVariable1.RequestXML = Nothing
            ' Collects the names of ledgers whose reply could not be parsed or whose vouchers
            ' failed part way. The Contains checks keep each name once, and all of them are shown
            ' in one message after the loop rather than stopping the run.
            Dim Failed_Ledgers As New List(Of String)
            ' Each ledger is fetched and parsed on its own. A parse or voucher failure marks only
            ' that ledger, but a failure while building or sending the request stops the whole
            ' loop.
            For Each itm In Ary_LedgersUnderExpenseVouchers
                ' Ledger and Tr_Led are class fields, set here for each ledger. Ledger is escaped
                ' below and goes into the request, while Tr_Led keeps the name as listed so that
                ' failure messages show it unchanged. For example, "R&D Expenses" is sent as
                ' "R&amp;D Expenses" but reported as "R&D Expenses".
                Ledger = itm.ToString
                Tr_Led = Ledger

                '--Find & Replace Special Characters
                If Ledger.Contains("&") Then
                    ' Each check below runs in turn, so every listed character found is converted.
                    ' The accented letters become decimal character references; for example, Â is
                    ' code point 194, giving "&#194;".
                    Try
                        ' Ampersands are escaped first, before the character references further
                        ' down are added. This order keeps the "&" inside "&#194;" and its peers
                        ' from being turned into "&amp;". A name with no "&" skips this step.
                        Ledger = Ledger.Replace("&", "&amp;")
                    Catch ex As Exception
                    End Try
                End If
                ' Angle brackets would otherwise be read as markup inside the CHILDOF element, so
                ' "A<B>" is sent as "A&lt;B&gt;".
                Ledger = Ledger.Replace("<", "&lt;").Replace(">", "&gt;")
                If Ledger.Contains("""") Then
                    Try
                        ' The name is placed between literal double quotes inside CHILDOF, so any
                        ' quote mark in the name is dropped rather than escaped. For example, 5"
                        ' Pipes is requested as 5 Pipes.
                        Ledger = Ledger.Replace("""", "")
                    Catch ex As Exception
                    End Try

                End If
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
                    'Export XML from Tally
                    If Rb_TallyGateway.Checked = True Then
                        ' Both radio options build the same request. It asks for the
                        ' VOUCHERS:LEDGER collection whose CHILDOF is this ledger, with the fields
                        ' named in FETCH, from 1 April of gReMinVal to 31 March of gReMaxVal. With
                        ' "2022" and "2023", the range is "01/04/2022" to "31/03/2023".
                        GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>Vouchers of Party</ID></HEADER><BODY><DESC><STATICVARIABLES><EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=""Date"">""01/04/" + GlobalVariable1.gReMinVal + """</SVFROMDATE><SVTODATE TYPE=""Date"">""31/03/" + GlobalVariable1.gReMaxVal + """</SVTODATE></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No""><TYPE>VOUCHERS:LEDGER</TYPE><CHILDOF>""" + Ledger + """</CHILDOF><FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                    ElseIf Rb_Custom.Checked = True Then
                        GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>Vouchers of Party</ID></HEADER><BODY><DESC><STATICVARIABLES><EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=""Date"">""01/04/" + GlobalVariable1.gReMinVal + """</SVFROMDATE><SVTODATE TYPE=""Date"">""31/03/" + GlobalVariable1.gReMaxVal + """</SVTODATE></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No""><TYPE>VOUCHERS:LEDGER</TYPE><CHILDOF>""" + Ledger + """</CHILDOF><FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                    End If

                    prevReqXML = Nothing
                    ' Response_TallyRequest is called with no argument, after RequestXML has been
                    ' set for this ledger just above. Its text is what every later step of this
                    ' iteration works on.
                    prevReqXML = GlobalVariable1.Response_TallyRequest()
                    Try
                        If Ledger.Contains("&#194;") Then
                            Try
                                prevReqXML = prevReqXML.Replace("?", "Â")
                            Catch ex As Exception
                            End Try
                            Try
                                prevReqXML = prevReqXML.Replace("�", "Â")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#264;") Then
                            Try
                                prevReqXML = prevReqXML.Replace("?", "Ĉ")
                            Catch ex As Exception
                            End Try
                            Try
                                prevReqXML = prevReqXML.Replace("�", "Ĉ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#202;") Then
                            Try
                                prevReqXML = prevReqXML.Replace("?", "Ê")
                            Catch ex As Exception
                            End Try
                            Try
                                prevReqXML = prevReqXML.Replace("�", "Ê")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#284;") Then
                            Try
                                prevReqXML = prevReqXML.Replace("?", "Ĝ")
                            Catch ex As Exception
                            End Try
                            Try
                                prevReqXML = prevReqXML.Replace("�", "Ĝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#292;") Then
                            Try
                                prevReqXML = prevReqXML.Replace("?", "Ĥ")
                            Catch ex As Exception
                            End Try
                            Try
                                prevReqXML = prevReqXML.Replace("�", "Ĥ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#206;") Then
                            Try
                                prevReqXML = prevReqXML.Replace("?", "Î")
                            Catch ex As Exception
                            End Try
                            Try
                                prevReqXML = prevReqXML.Replace("�", "Î")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#308;") Then
                            Try
                                prevReqXML = prevReqXML.Replace("?", "Ĵ")
                            Catch ex As Exception
                            End Try
                            Try
                                prevReqXML = prevReqXML.Replace("�", "Ĵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#212;") Then
                            Try
                                prevReqXML = prevReqXML.Replace("?", "Ô")
                            Catch ex As Exception
                            End Try
                            Try
                                prevReqXML = prevReqXML.Replace("�", "Ô")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#348;") Then
                            Try
                                prevReqXML = prevReqXML.Replace("?", "Ŝ")
                            Catch ex As Exception
                            End Try
                            Try
                                prevReqXML = prevReqXML.Replace("�", "Ŝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#219;") Then
                            Try
                                prevReqXML = prevReqXML.Replace("?", "Û")
                            Catch ex As Exception
                            End Try
                            Try
                                prevReqXML = prevReqXML.Replace("�", "Û")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#372;") Then
                            Try
                                prevReqXML = prevReqXML.Replace("?", "Ŵ")
                            Catch ex As Exception
                            End Try
                            Try
                                prevReqXML = prevReqXML.Replace("�", "Ŵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#374;") Then
                            Try
                                prevReqXML = prevReqXML.Replace("?", "Ŷ")
                            Catch ex As Exception
                            End Try
                            Try
                                prevReqXML = prevReqXML.Replace("�", "Ŷ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#7824;") Then
                            Try
                                prevReqXML = prevReqXML.Replace("?", "Ẑ")
                            Catch ex As Exception
                            End Try
                            Try
                                prevReqXML = prevReqXML.Replace("�", "Ẑ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#226;") Then
                            Try
                                prevReqXML = prevReqXML.Replace("?", "â")
                            Catch ex As Exception
                            End Try
                            Try
                                prevReqXML = prevReqXML.Replace("�", "â")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#265;") Then
                            Try
                                prevReqXML = prevReqXML.Replace("?", "ĉ")
                            Catch ex As Exception
                            End Try
                            Try
                                prevReqXML = prevReqXML.Replace("�", "ĉ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#234;") Then
                            Try
                                prevReqXML = prevReqXML.Replace("?", "ê")
                            Catch ex As Exception
                            End Try
                            Try
                                prevReqXML = prevReqXML.Replace("�", "ê")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#285;") Then
                            Try
                                prevReqXML = prevReqXML.Replace("?", "ĝ")
                            Catch ex As Exception
                            End Try
                            Try
                                prevReqXML = prevReqXML.Replace("�", "ĝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#293;") Then
                            Try
                                prevReqXML = prevReqXML.Replace("?", "ĥ")
                            Catch ex As Exception
                            End Try
                            Try
                                prevReqXML = prevReqXML.Replace("�", "ĥ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#238;") Then
                            Try
                                prevReqXML = prevReqXML.Replace("?", "î")
                            Catch ex As Exception
                            End Try
                            Try
                                prevReqXML = prevReqXML.Replace("�", "î")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#309;") Then
                            Try
                                prevReqXML = prevReqXML.Replace("?", "ĵ")
                            Catch ex As Exception
                            End Try
                            Try
                                prevReqXML = prevReqXML.Replace("�", "ĵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#244;") Then
                            Try
                                prevReqXML = prevReqXML.Replace("?", "ô")
                            Catch ex As Exception
                            End Try
                            Try
                                prevReqXML = prevReqXML.Replace("�", "ô")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#349;") Then
                            Try
                                prevReqXML = prevReqXML.Replace("?", "ŝ")
                            Catch ex As Exception
                            End Try
                            Try
                                prevReqXML = prevReqXML.Replace("�", "ŝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#251;") Then
                            Try
                                prevReqXML = prevReqXML.Replace("?", "û")
                            Catch ex As Exception
                            End Try
                            Try
                                prevReqXML = prevReqXML.Replace("�", "û")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#373;") Then
                            Try
                                prevReqXML = prevReqXML.Replace("?", "ŵ")
                            Catch ex As Exception
                            End Try
                            Try
                                prevReqXML = prevReqXML.Replace("�", "ŵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#375;") Then
                            Try
                                prevReqXML = prevReqXML.Replace("?", "ŷ")
                            Catch ex As Exception
                            End Try
                            Try
                                prevReqXML = prevReqXML.Replace("�", "ŷ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#7825;") Then
                            Try
                                prevReqXML = prevReqXML.Replace("?", "ẑ")
                            Catch ex As Exception
                            End Try
                            Try
                                prevReqXML = prevReqXML.Replace("�", "ẑ")
                            Catch ex As Exception
                            End Try
                        Else
                            prevReqXML = prevReqXML.Replace("?", "")
                        End If
                    Catch ex As Exception
                    End Try

                    Try
                        ' Failures here are ignored. HttpReplace is called again right after this
                        ' Try, outside the connection handler.
                        GlobalVariable1.HttpReplace()

                    Catch ex As Exception
                    End Try
                Catch ex2 As Exception
                    ' Any exception while building or sending the request ends the whole method,
                    ' not just this ledger. Rows already gathered for earlier ledgers stay in the
                    ' grid, and no sheet is written.
                    GlobalVariable1.EndProgressBar()
                    MessageBox.Show("Error in Tally Connection: " & ex2.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try

                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception
                End Try
                GlobalVariable1.EndProgressBar()
                ' The status text uses the escaped Ledger, so a name with "&" shows "&amp;" here.
                PRISAREX_PF.processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")

                ' In Visual Basic, comparing a String with Nothing is also True for "". So an
                ' empty or missing reply skips that ledger, and later ledgers are still fetched.
                If prevReqXML = Nothing Then
                    GlobalVariable1.EndProgressBar()
                    Continue For
                End If

                Try
                    Dim strInput = prevReqXML
                    ' Encoded CR/LF and &quot; references are removed before parsing, so line
                    ' breaks and quote marks disappear from narrations and names in the output.
                    Dim regexObj As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    Dim strOutput = regexObj.Replace(strInput, "")
                    prevReqXML = strOutput
                Catch ex As Exception
                End Try

                Try
                    ' Character code 5 is not allowed in an XML 1.0 document, so XmlDocument.Load
                    ' would reject the reply if it were left in. It is turned into a space
                    ' instead.
                    prevReqXML = prevReqXML.Replace(Chr(5), " ")
                Catch ex As Exception
                End Try

                Try
                    Dim xmlDoc As New XmlDocument()
                    Try
                        ' The reply is parsed straight from memory first. If that throws, the text
                        ' is handed to GetNewXMLFile and the document is read from test_Db.XML
                        ' under pfFolderPath instead. If that also fails, the Catch at the end of
                        ' the ledger adds the ledger to Failed_Ledgers and none of its vouchers
                        ' are listed.
                        xmlDoc.Load(New StringReader(prevReqXML))
                    Catch ex As Exception
                        GetNewXMLFile(prevReqXML)
                        xmlDoc.Load(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                    End Try
                    ' The absolute path means only VOUCHER elements under
                    ' ENVELOPE/BODY/DATA/COLLECTION are read. A reply shaped any other way gives
                    ' an empty list and adds no rows, without raising an error.
                    Dim voucherNodes As XmlNodeList = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")
                    For Each voucherNode As XmlNode In voucherNodes
                        ' Counts the grid rows added for this voucher, so the same number can be
                        ' removed from the end if the voucher is rejected or fails.
                        Dim i As Integer = 0
                        Try
                        ' Holds the lowercased names of the ledgers this voucher posts to,
                        ' gathered from both ledger entry lists, for the "tds" test that runs
                        ' after the rows are built.
                        Dim Cre_Led_AryLst As New ArrayList
                        Dim tdsdate As String = ""
                        Dim vchtype As String = ""
                        Dim vchno As String = ""
                        Dim tdsdatevalue As String = Nothing
                        Dim isoptional As String = "NO"
                        Try
                            'Export Voucher Date,Voucher Type Name,Voucher Number,Optional
                            tdsdate = voucherNode.SelectSingleNode("DATE").InnerText
                            vchtype = voucherNode.SelectSingleNode("VOUCHERTYPENAME").InnerText
                            Try
                                ' Attendance vouchers are skipped before any row is added, so
                                ' nothing needs removing. Continue For here moves on to the next
                                ' voucher.
                                If vchtype = "Attendance" Then
                                    Continue For
                                End If
                            Catch ex As Exception
                            End Try
                            ' A missing element makes SelectSingleNode return Nothing and
                            ' InnerText throw, and the Catch below swallows that. The fields read
                            ' so far are kept and the rest keep their defaults. For example, with
                            ' no VOUCHERNUMBER the number stays "" and ISOPTIONAL is never read.
                            vchno = voucherNode.SelectSingleNode("VOUCHERNUMBER").InnerText
                            isoptional = voucherNode.SelectSingleNode("ISOPTIONAL").InnerText
                            ' The check ignores case, so "yes" or "YES" also marks the voucher.
                            ' Voucher "15" then shows as "(Optional) 15".
                            If LCase(isoptional) = LCase("Yes") Then
                                vchno = "(Optional) " & vchno
                            End If

                        Catch ex As Exception
                        End Try
                        Try
                            ' An empty tdsdate skips this block. A shorter one makes Substring throw
                            ' here and again in the Catch.
                            ' That leaves the voucher loop through the outer Catch, so this
                            ' ledger's remaining vouchers are dropped.
                            If tdsdate IsNot Nothing AndAlso tdsdate <> "" Then
                                ' DATE is read as yyyymmdd. For "20230415", CDate is given
                                ' "15/04/2023", and the next line joins "15", getMonthName("04")
                                ' and "2023" with spaces. Whether CDate accepts the text or
                                ' throws, the Catch builds the same string, so tdsdatevalue ends
                                ' up the same either way.
                                tdsdatevalue = CDate(tdsdate.Substring(6, 2) & "/" & tdsdate.Substring(4, 2) & "/" & tdsdate.Substring(0, 4))
                                tdsdatevalue = (tdsdate.Substring(6, 2) & " " & getMonthName((tdsdate.Substring(4, 2))) & " " & tdsdate.Substring(0, 4))
                            End If
                        Catch ex As Exception
                            tdsdatevalue = (tdsdate.Substring(6, 2) & " " & getMonthName((tdsdate.Substring(4, 2))) & " " & tdsdate.Substring(0, 4))
                        End Try
                        Try
                            DGV_DisplayExt.Refresh()
                            ' Fixes the grid at eight columns: 0 date, 1 ledger name, 2 voucher
                            ' type, 3 voucher number, 4 amounts that carried a minus sign, 5 other
                            ' amounts, 6 parent and 7 primary group. The same indexes reappear in
                            ' the lookup, in the cleanup and in the sheet's columns E:F, G and H.
                            DGV_DisplayExt.ColumnCount = 8
                        Catch ex As Exception
                        End Try
                        ' Each voucher that gets this far has one row added here before its
                        ' entries are read. The first entry found in any of the three lists fills
                        ' this row, and each later entry adds a row of its own.
                        DGV_DisplayExt.Rows.Add()
                        i += 1
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = tdsdatevalue
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = vchtype
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = vchno
                        Dim ii As Integer = 0
                        Dim tdsledname1 As String = ""
                        Dim tdsamount1 As String = ""
                        Dim tdsledname As String = ""
                        Dim tdsamount As String = ""

                        ' ii is shared by this loop and the two that follow, so it counts entries
                        ' across all three lists. A voucher with one LEDGERENTRIES.LIST and two
                        ' ALLLEDGERENTRIES.LIST entries fills the first row and adds two more,
                        ' leaving i at 3. A voucher with none of them keeps a single row with
                        ' column 1 empty.
                        Dim ARY_LEDGERENTRIES As XmlNodeList = voucherNode.SelectNodes("LEDGERENTRIES.LIST")
                        For Each Ndnn As XmlNode In ARY_LEDGERENTRIES
                            If ii = 0 Then
                                tdsledname = ""
                                tdsamount = ""
                                Try
                                    'Export Ledger Name,Ledger Amount
                                    tdsledname = Ndnn.SelectSingleNode("LEDGERNAME").InnerText
                                    ' The name is lowercased so the later test can look for "tds"
                                    ' without regard to case.
                                    Cre_Led_AryLst.Add(LCase(tdsledname))
                                    tdsamount = Ndnn.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = tdsledname
                                ' The sign picks the column and is removed. "-1500.00" goes to
                                ' column 4 as "1500.00", and "1500.00" goes to column 5 unchanged.
                                ' Text containing "=" keeps only what follows the first "=". For
                                ' "X = -₹ 800.00" that is " -₹ 800.00", which becomes " 800.00"
                                ' here and is cut down to digits later.
                                If tdsamount.Contains("-") Then
                                    If tdsamount.Contains("=") Then
                                        Dim amtarr() As String = tdsamount.Split(New Char() {"="c})
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = amtarr(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = tdsamount.Replace("-", "")
                                    End If
                                Else
                                    If tdsamount.Contains("=") Then
                                        Dim amtarr() As String = tdsamount.Split(New Char() {"="c})
                                        ' On this side, the text removed includes a leading space,
                                        ' so " ₹ 800.00" after the "=" becomes "800.00". Anything
                                        ' after a second "=" is dropped, since only amtarr(1) is
                                        ' used.
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = amtarr(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = tdsamount
                                    End If
                                End If
                            Else
                                ' Every entry after the first gets its own row, repeating the
                                ' voucher's date, type and number, so that each row can be
                                ' filtered on its own in the sheet.
                                Try
                                    DGV_DisplayExt.Refresh()
                                    DGV_DisplayExt.ColumnCount = 8
                                Catch ex As Exception
                                End Try
                                DGV_DisplayExt.Rows.Add()
                                i += 1
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = tdsdatevalue
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = vchtype
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = vchno
                                tdsledname1 = ""
                                tdsamount1 = ""
                                Try
                                    'Export Ledger Name,Ledger Amount
                                    tdsledname1 = Ndnn.SelectSingleNode("LEDGERNAME").InnerText
                                    Cre_Led_AryLst.Add(LCase(tdsledname1))
                                    tdsamount1 = Ndnn.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = tdsledname1
                                If tdsamount1.Contains("-") Then
                                    If tdsamount1.Contains("=") Then
                                        Dim amtarr() As String = tdsamount1.Split(New Char() {"="c})
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = amtarr(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = tdsamount1.Replace("-", "")
                                    End If
                                Else
                                    If tdsamount1.Contains("=") Then
                                        Dim amtarr() As String = tdsamount1.Split(New Char() {"="c})
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = amtarr(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = tdsamount1
                                    End If
                                End If
                            End If
                            ' ii is only ever incremented, never reset within the voucher. For the
                            ' next list, ii = 0 holds only when no earlier list had any entry.
                            ii += 1
                        Next

                        Try
                            ' The whole list runs inside one Try, so an error on one entry
                            ' silently stops the rest of this list. The rows already added are
                            ' kept and still counted in i.
                            Dim secondaryrows As XmlNodeList = voucherNode.SelectNodes("ALLLEDGERENTRIES.LIST")
                            For Each Ndnn As XmlNode In secondaryrows
                                If ii = 0 Then
                                    Dim secledname As String = ""
                                    Dim secamount As String = ""
                                    Try
                                        secledname = Ndnn.SelectSingleNode("LEDGERNAME").InnerText
                                        Cre_Led_AryLst.Add(LCase(secledname))
                                        secamount = Ndnn.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = secledname
                                    If secamount.Contains("-") Then
                                        If secamount.Contains("=") Then
                                            Dim amtarr() As String = secamount.Split(New Char() {"="c})
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = amtarr(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = secamount.Replace("-", "")
                                        End If
                                    Else
                                        If secamount.Contains("=") Then
                                            Dim amtarr() As String = secamount.Split(New Char() {"="c})
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = amtarr(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = secamount
                                        End If
                                    End If
                                Else
                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 8
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows.Add()
                                    i += 1
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = tdsdatevalue
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = vchtype
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = vchno
                                    Dim secledname1 As String = ""
                                    Dim secamount1 As String = ""
                                    Try
                                        secledname1 = Ndnn.SelectSingleNode("LEDGERNAME").InnerText
                                        Cre_Led_AryLst.Add(LCase(secledname1))
                                        secamount1 = Ndnn.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = secledname1
                                    If secamount1.Contains("-") Then
                                        If secamount1.Contains("=") Then
                                            Dim amtarr() As String = secamount1.Split(New Char() {"="c})
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = amtarr(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = secamount1.Replace("-", "")
                                        End If
                                    Else
                                        If secamount1.Contains("=") Then
                                            Dim amtarr() As String = secamount1.Split(New Char() {"="c})
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = amtarr(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = secamount1
                                        End If
                                    End If
                                End If
                                ii += 1
                            Next
                        Catch ex As Exception
                        End Try
                        Try
                            ' Reads the accounting allocations under each inventory entry. They
                            ' add rows the same way as the other two lists.
                            Dim thirdrows As XmlNodeList = voucherNode.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                            For Each Ndnn As XmlNode In thirdrows
                                If ii = 0 Then
                                    Dim secledname3 As String = ""
                                    Dim secamount3 As String = ""
                                    Try
                                        secledname3 = Ndnn.SelectSingleNode("LEDGERNAME").InnerText
                                        secamount3 = Ndnn.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = secledname3
                                    If secamount3.Contains("-") Then
                                        If secamount3.Contains("=") Then
                                            Dim amtarr() As String = secamount3.Split(New Char() {"="c})
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = amtarr(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = secamount3.Replace("-", "")
                                        End If
                                    Else
                                        If secamount3.Contains("=") Then
                                            Dim amtarr() As String = secamount3.Split(New Char() {"="c})
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = amtarr(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = secamount3
                                        End If
                                    End If
                                Else
                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 8
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows.Add()
                                    i += 1
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = tdsdatevalue
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = vchtype
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = vchno
                                    Dim secledname4 As String = ""
                                    Dim secamount4 As String = ""
                                    Try
                                        secledname4 = Ndnn.SelectSingleNode("LEDGERNAME").InnerText
                                        secamount4 = Ndnn.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = secledname4
                                    If secamount4.Contains("-") Then
                                        If secamount4.Contains("=") Then
                                            Dim amtarr() As String = secamount4.Split(New Char() {"="c})
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = amtarr(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = secamount4.Replace("-", "")
                                        End If
                                    Else
                                        If secamount4.Contains("=") Then
                                            Dim amtarr() As String = secamount4.Split(New Char() {"="c})
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = amtarr(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = secamount4
                                        End If
                                    End If
                                End If
                                ii += 1
                            Next
                        Catch ex As Exception
                        End Try

                        Try
                            ' A voucher is kept only if some collected ledger name contains "tds"
                            ' anywhere, case-insensitively (only if none does, while
                            ' KeepVouchersWithTDS is False). For example, "TDS on Contract"
                            ' becomes "tds on contract" and matches. Names from inventory accounting
                            ' allocations are never collected, so they cannot make a voucher
                            ' qualify.
                            Dim arraycopy As Boolean = Cre_Led_AryLst.ToArray.Any(Function(x As Object) x.ToString.Contains("tds"))
                            If arraycopy = KeepVouchersWithTDS Then

                            Else
                                ' The voucher's rows are always the last i rows of the grid,
                                ' because rows are only ever appended, so removing from the end i
                                ' times drops exactly them. For a voucher that is kept, nothing is
                                ' removed.
                                For r As Integer = 1 To i
                                    DGV_DisplayExt.Rows.RemoveAt(DGV_DisplayExt.Rows.Count - 1)
                                Next
                            End If

                        Catch ex As Exception
                        End Try
                        Catch ex As Exception
                            ' A voucher that fails part way loses the rows it added, and the
                            ' ledger's later vouchers are still read.
                            For r As Integer = 1 To i
                                DGV_DisplayExt.Rows.RemoveAt(DGV_DisplayExt.Rows.Count - 1)
                            Next
                            If Not Failed_Ledgers.Contains(Tr_Led) Then Failed_Ledgers.Add(Tr_Led)
                        End Try
                    Next
                Catch ex As Exception
                    ' Reached when neither the in-memory text nor the file can be parsed, or when
                    ' the parsed document has no root element. No vouchers of this ledger are
                    ' listed in either case.
                    If Not Failed_Ledgers.Contains(Tr_Led) Then Failed_Ledgers.Add(Tr_Led)
                End Try
            Next
            ' One message lists every failed ledger, one per line, after all ledgers have been
            ' tried. The sheet is still built from the rows that were gathered.
            If Failed_Ledgers.Count > 0 Then MessageBox.Show("Error in extracting the transactions of:" & vbCrLf & String.Join(vbCrLf, Failed_Ledgers), "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ' The ODBC lookup runs only when at least one of the two columns is asked for.
            ' Otherwise, columns 6 and 7 stay empty and are deleted from the sheet later.
            If Chk_Parent.Checked = True Or Chk_PrimaryGroup.Checked = True Then
                Try
                    Dim dataCon As New OdbcConnection
                    Dim dt As DataTable = New DataTable
                    Try
                        ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN
                        ' whose bitness matches the running process is picked. If any step in this
                        ' block throws, the Catch below swallows it and the group columns stay
                        ' empty.
                        If IntPtr.Size = 4 Then
                            dataCon = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                        ElseIf IntPtr.Size = 8 Then
                            dataCon = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                        End If
                    Catch ex4 As Exception
                    End Try
                    Dim Qry As String = ""
                    ' Each returned row holds name, parent and primary group in positions 0, 1 and
                    ' 2, which are read by index below.
                    Qry = "Select $Name,$Parent,$_PrimaryGroup from ListofAllLedgers"
                    dataCon.Open()
                    Try
                        Dim itm_da As New OdbcDataAdapter(Qry, dataCon)
                        itm_da.Fill(dt)
                    Finally
                        ' The Finally closes the connection even when Fill fails. That exception
                        ' still reaches the outer Catch, which ignores it.
                        dataCon.Close()
                    End Try

                    ' Each ledger row returned from Tally is compared with every grid row,
                    ' ignoring case, so the work grows with the number of ledgers times the number
                    ' of rows. All rows naming that ledger get the same parent and group, and rows
                    ' that match no ledger keep columns 6 and 7 empty.
                    For Each tt As DataRow In dt.Rows
                        Dim Rcount As Integer = DGV_DisplayExt.RowCount - 1
                        For i As Integer = 0 To Rcount
                            If LCase(tt(0)) = LCase(DGV_DisplayExt.Rows(i).Cells(1).Value) Then
                                DGV_DisplayExt.Rows(i).Cells(6).Value = tt(1)
                                DGV_DisplayExt.Rows(i).Cells(7).Value = tt(2)
                            End If
                        Next
                    Next
                Catch ex5 As Exception
                End Try
            End If
            Try
                Dim rcnt As Integer = DGV_DisplayExt.Rows.Count - 1
                For i As Integer = 0 To rcnt
                    If DGV_DisplayExt.Rows(i).Cells(4).Value IsNot Nothing Then
                        ' Column 4 loses its minus signs first. Then, in both amount columns,
                        ' every character other than a digit or "." is removed wherever it occurs.
                        ' The loop walks the original text while target shrinks. For example, "
                        ' 1,23,456.50" becomes "123456.50". Since the signs are gone, only the
                        ' column shows which side an amount came from.
                        Dim cre As String = DGV_DisplayExt.Rows(i).Cells(4).Value.ToString.Replace("-", "")
                        DGV_DisplayExt.Rows(i).Cells(4).Value = cre
                        Dim withtds As String = CStr(DGV_DisplayExt.Rows(i).Cells(4).Value)
                        Dim target As String = withtds

                        ' An empty string also compares equal to Nothing here, so empty cells are
                        ' left as they are.
                        If withtds <> Nothing Then
                            For Each c As Char In target
                                Select Case c
                                    Case "."c, "0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c
                                        Exit Select
                                    Case Else
                                        target = target.Replace(c, String.Empty)
                                        Exit Select
                                End Select
                            Next c
                        End If

                        DGV_DisplayExt.Rows(i).Cells(4).Value = target
                    End If
                    ' Applies the same digit-and-dot filter. Column 5 never had its signs removed,
                    ' but the filter drops any "-" anyway.
                    If DGV_DisplayExt.Rows(i).Cells(5).Value IsNot Nothing Then
                        Dim deb As String = CStr(DGV_DisplayExt.Rows(i).Cells(5).Value)
                        Dim target As String = deb
                        If deb <> Nothing Then
                            For Each c As Char In target
                                Select Case c
                                    Case "."c, "0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c
                                        Exit Select
                                    Case Else
                                        target = target.Replace(c, String.Empty)
                                        Exit Select
                                End Select
                            Next c
                        End If
                        DGV_DisplayExt.Rows(i).Cells(5).Value = target
                    End If
                Next
            Catch ex As Exception
            End Try

            ' This alignment affects only how the grid displays. The sheet is aligned separately
            ' below.
            DGV_DisplayExt.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_DisplayExt.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            ' With no rows, a sheet reading "No Records Found" is added and the method returns at
            ' once. That path skips the headers, the formatting and the removal of test_Db.XML.
            If DGV_DisplayExt.RowCount = 0 Then
                GlobalVariable1.EndProgressBar()
                ' Worksheets.Add with only After set places the new sheet right after the active
                ' one and makes it active, which is why every later step works on ActiveSheet.
                Dim sht1 As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim SrcFName As String = GlobalVariable1.GFName
                Try
                    ' Renaming fails if "Vch_" plus the name is already taken or longer than
                    ' Excel's 31-character limit, or if the lookup throws. The sheet then keeps
                    ' Excel's default name.
                    SheetFileName = GlobalVariable1.ListOfSheetNames(SrcFName)
                    Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.Font.Bold = True
                Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
                Exit Sub
            End If
            Tr_Bal = "No"
            Dim sht As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim SrcFName1 As String = GlobalVariable1.GFName
            Try
                SheetFileName = GlobalVariable1.ListOfSheetNames(SrcFName1)
                Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
            Catch ex As Exception

            End Try
            Try
                GlobalVariable1.Delimiters()
            Catch ex As Exception
            End Try
            For i = 0 To DGV_DisplayExt.Columns.Count - 1
                ' Row 1 takes the grid's header texts, which the paste below leaves out.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = DGV_DisplayExt.Columns(i).HeaderText.ToString
            Next
            Dim S As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim emptyObj As Object = Type.Missing
            With S
                .Range("A1", emptyObj).EntireRow.Font.Bold = True
                ' The grid is copied as Unicode text without headers and pasted at A2, so it lands
                ' under the header row. The grid's clipboard text is tab-separated, which Excel
                ' splits into columns. Whatever the user had on the clipboard is replaced.
                DGV_DisplayExt.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_DisplayExt.SelectAll()
                Dim sObj As String = TryCast(DGV_DisplayExt.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(sObj, TextDataFormat.UnicodeText)
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Paste()
            End With
            releaseObject1(S)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            ' Any column still wider than 80 after AutoFit is capped at 80 and wraps its text, so
            ' long ledger names do not stretch the sheet.
            For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select
            Next i

            Try
                ' Columns A (date), D (voucher number) and E and F (amounts) are aligned right,
                ' and G and H (parent and primary group) left. All of this sits in one Try, so an
                ' error skips the remaining alignments without notice.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 7).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.Cells(1, 8).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.Cells(1, 1).Select()

            Catch ex As Exception
            End Try

            Try
                ' E and F hold grid columns 4 and 5, the two amount columns.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception
            End Try

            Try
                ' H must be deleted before G. If G went first, the primary group column would
                ' shift into G and the H deletion would miss it. With both boxes clear, H and then
                ' G are removed, leaving columns A to F.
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
                ' The fallback file read when a reply could not be parsed from memory is removed
                ' here, once the sheet has been built.
                If System.IO.File.Exists(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try

            GlobalVariable1.FreezeHeaderRow()
            Try
                EmpCol()
                GlobalVariable1.HormoniseColName()
            Catch ex As Exception
            End Try

            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' Turns on AutoFilter over the region around A1, which is the header row and the
            ' pasted data.
            Globals.ThisAddIn.Application.Selection.AutoFilter()
        Catch ex As Exception
            ' Any error not handled above ends the run here with one message, and the sheet may be
            ' only partly built by then.
            MessageBox.Show("Error: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
        ' This also runs after any exception, so the progress bar is always ended when the
        ' method finishes here.
        GlobalVariable1.EndProgressBar()
    End Sub

    ' False only while ListOfLedgersDetails4VouchersWithOutTDS runs.
    Dim KeepVouchersWithTDS As Boolean = True

    ''' <summary>
    ''' The expense vouchers that post to no ledger whose name contains "tds": the TDS listing with
    ''' its test turned round.
    ''' </summary>
    Private Sub ListOfLedgersDetails4VouchersWithOutTDS()
        ' The Finally restores the flag even if the listing throws, so the next TDS listing is not
        ' inverted.
        KeepVouchersWithTDS = False
        Try
            ListOfLedgersDetails4VouchersWithTDS()
        Finally
            KeepVouchersWithTDS = True
        End Try
    End Sub
End Class
