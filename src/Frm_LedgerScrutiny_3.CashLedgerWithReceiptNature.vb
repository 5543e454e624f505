' Fetches Payment vouchers for each ledger checked in Chk_SelectLedger from the server reached by
' Response_TallyRequest, lays their ledger entries out in the DGV_DisplayExt grid, and turns the
' grid into a new worksheet in the active workbook. For each ledger, the name is escaped into the
' CHILDOF element of an XML export request held in the member RequestXML. The reply is patched for
' accented letters and stray characters, loaded with XmlDocument and walked voucher by voucher,
' giving one grid row per ledger entry. After all ledgers are read, the amount cells are cut down
' to digits and dots and the grid is pasted through the clipboard onto a sheet added after the
' active one. That sheet is then formatted, rows with a blank column E are filtered out, column F
' is deleted and the E header becomes Amount.
Imports System.Data.OleDb
Imports System.Math
Imports System.Management
Imports System.IO
Imports System.Xml
Imports System.Xml.XPath
Imports System.Xml.Serialization
Imports System.ComponentModel.DefaultValueAttribute
Imports Microsoft.Office.Interop
Imports Microsoft.VisualBasic.Strings
Imports System.Reflection
Imports Microsoft.Office.Interop.Excel
Imports System.Text.RegularExpressions

Imports WINCER_Tab
Imports System.Drawing.Drawing2D

Imports WINCER_GRD
Imports WINCER_PF

Imports System.Net.Http

Partial Public Class Frm_LedgerScrutiny_3
    Inherits System.Windows.Forms.Form

    Private Sub CashLedgerWithReceiptNature()

        ' Excel screen redraws and alert prompts stay off through the extraction and the sheet
        ' work. The outer catch turns both back on, and the filter step near the end turns
        ' DisplayAlerts off again before it deletes rows.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        ' The grid is unbound first so that the later ColumnCount and Rows.Add calls can work,
        ' because a DataGridView with a data source rejects rows added by hand. Rows.Clear then
        ' drops rows from any earlier run, so the grid holds only this run's vouchers.
        DGV_DisplayExt.DataSource = Nothing
        DGV_DisplayExt.Rows.Clear()

        ' SheetAdded becomes True only once the result worksheet exists. The outer catch reads it
        ' to decide whether the method ends there or goes on to the row filtering after the Try.
        Dim SheetAdded As Boolean = False
        Try
            ' The progress bar is started once for the whole run, before the first request.
            ' EndProgressBar is then called once per ledger below, on the empty-reply path, and
            ' again after the sheet formatting.
            StartProgressBar1()

            ' ResponseXML holds one ledger's reply at a time. It is reset before each request and
            ' rewritten in place by every cleanup step up to the parse.
            Dim ResponseXML As String = Nothing

            ' RequestXML is a member, not a local. It is rebuilt for each ledger just before
            ' Response_TallyRequest, which is called with no arguments.
            RequestXML = Nothing

            ' Ledger is a member field that is overwritten with each checked item. If nothing is
            ' checked, the loop does no work, the grid stays empty and the method ends on the No
            ' Records Found sheet.
            For Each item In Chk_SelectLedger.CheckedItems
                Ledger = item.ToString

                ' Each check below runs in turn, so every listed character found is escaped. The
                ' name goes straight into the CHILDOF element of the request, and a bare "&" or "<"
                ' would make that XML ill-formed.
                If Ledger.Contains("&") = True Or Ledger.Contains("<") = True Then
                    ' Ampersands are escaped before any numeric character reference is added
                    ' below. This keeps the "&" that begins "&#194;" and the other references from
                    ' being turned into "&amp;" by this step.
                    Try
                        Ledger = Ledger.Replace("&", "&amp;").Replace("<", "&lt;")
                    Catch ex As Exception
                    End Try
                End If
                ' Double quotes are removed, not escaped. CHILDOF below wraps the name in quote
                ' characters of its own, and the shortened name is the one sent in the request.
                If Ledger.Contains(Chr(34)) = True Then
                    Try
                        Ledger = Ledger.Replace(Chr(34), "")
                    Catch ex As Exception
                    End Try
                End If
                ' From here, each circumflex letter, capitals first and then small letters, is
                ' replaced with a decimal numeric character reference. Each reference equals the
                ' Unicode code point of the letter it replaces. These references also act as the
                ' markers that the reply handling further down searches for when it picks which
                ' letter to restore.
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
                ' The Else on this last test only leaves Ledger as it is. Each replacement above
                ' has already been applied on its own, whatever this final test finds.
                If Ledger.Contains("ẑ") = True Then
                    Try
                        Ledger = Ledger.Replace("ẑ", "&#7825;")
                    Catch ex As Exception
                    End Try
                Else
                    Ledger = Ledger
                End If

                Try
                    ' The request asks for the collection Vouchers of Party, of type
                    ' VOUCHERS:LEDGER, limited to children of the quoted ledger name and to the
                    ' range set by the two date pickers. Day, month and year are joined with
                    ' slashes and are not zero-padded, and each whole date is wrapped in quote
                    ' characters inside SVFROMDATE and SVTODATE. FETCH names the voucher fields
                    ' the reply must carry, including ALLLEDGERENTRIES.LIST, which is read further
                    ' down.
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
            "<SVFROMDATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Chr(34) & Dtp_StartDate_Ext.Value.Day & "/" & Dtp_StartDate_Ext.Value.Month & "/" & Dtp_StartDate_Ext.Value.Year & Chr(34) & "</SVFROMDATE>" & _
            "<SVTODATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Chr(34) & Dtp_EndDate_Ext.Value.Day & "/" & Dtp_EndDate_Ext.Value.Month & "/" & Dtp_EndDate_Ext.Value.Year & Chr(34) & "</SVTODATE>" & _
            "</STATICVARIABLES>" & _
            "<TDL>" & _
            "<TDLMESSAGE>" & _
            "<COLLECTION NAME=" & Chr(34) & "Vouchers of Party" & Chr(34) & " ISMODIFY=" & Chr(34) & "No" & Chr(34) & ">" & _
            "<TYPE>VOUCHERS:LEDGER</TYPE>" & _
            "<CHILDOF>" & Chr(34) & "" & Ledger & "" & Chr(34) & "</CHILDOF>" & _
            "<FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH>" & _
            "</COLLECTION>" & _
            "</TDLMESSAGE>" & _
            "</TDL>" & _
            "</DESC>" & _
            "</BODY>" & _
            "</ENVELOPE>"

                    ResponseXML = Nothing

                    ' The reply text comes back as the return value. An exception from this call
                    ' or from building the request goes to the catch below, which stops the whole
                    ' run.
                    ResponseXML = Response_TallyRequest()

                    ' Only the first reference found in this ElseIf order decides the letter.
                    ' Every "?" and every U+FFFD replacement character anywhere in the reply
                    ' becomes that letter, not just those inside the ledger name. For example, a
                    ' ledger escaped to contain "&#244;" has every "?" in its reply turned into
                    ' "ô". A name with two different accented letters gets only the one that comes
                    ' first in this chain.
                    Try
                        ' If Response_TallyRequest returned Nothing, each Replace below throws and
                        ' the error is swallowed. ResponseXML then stays Nothing, and the
                        ' empty-reply check further down skips the ledger.
                        If Ledger.Contains("&#194;") Then
                            Try
                                ResponseXML = ResponseXML.Replace("?", "Â")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseXML = ResponseXML.Replace("�", "Â")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#264;") Then
                            Try
                                ResponseXML = ResponseXML.Replace("?", "Ĉ")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseXML = ResponseXML.Replace("�", "Ĉ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#202;") Then
                            Try
                                ResponseXML = ResponseXML.Replace("?", "Ê")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseXML = ResponseXML.Replace("�", "Ê")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#284;") Then
                            Try
                                ResponseXML = ResponseXML.Replace("?", "Ĝ")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseXML = ResponseXML.Replace("�", "Ĝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#292;") Then
                            Try
                                ResponseXML = ResponseXML.Replace("?", "Ĥ")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseXML = ResponseXML.Replace("�", "Ĥ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#206;") Then
                            Try
                                ResponseXML = ResponseXML.Replace("?", "Î")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseXML = ResponseXML.Replace("�", "Î")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#308;") Then
                            Try
                                ResponseXML = ResponseXML.Replace("?", "Ĵ")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseXML = ResponseXML.Replace("�", "Ĵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#212;") Then
                            Try
                                ResponseXML = ResponseXML.Replace("?", "Ô")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseXML = ResponseXML.Replace("�", "Ô")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#348;") Then
                            Try
                                ResponseXML = ResponseXML.Replace("?", "Ŝ")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseXML = ResponseXML.Replace("�", "Ŝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#219;") Then
                            Try
                                ResponseXML = ResponseXML.Replace("?", "Û")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseXML = ResponseXML.Replace("�", "Û")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#372;") Then
                            Try
                                ResponseXML = ResponseXML.Replace("?", "Ŵ")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseXML = ResponseXML.Replace("�", "Ŵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#374;") Then
                            Try
                                ResponseXML = ResponseXML.Replace("?", "Ŷ")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseXML = ResponseXML.Replace("�", "Ŷ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#7824;") Then
                            Try
                                ResponseXML = ResponseXML.Replace("?", "Ẑ")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseXML = ResponseXML.Replace("�", "Ẑ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#226;") Then
                            Try
                                ResponseXML = ResponseXML.Replace("?", "â")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseXML = ResponseXML.Replace("�", "â")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#265;") Then
                            Try
                                ResponseXML = ResponseXML.Replace("?", "ĉ")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseXML = ResponseXML.Replace("�", "ĉ")
                            Catch ex As Exception
                            End Try


                        ElseIf Ledger.Contains("&#234;") Then
                            Try
                                ResponseXML = ResponseXML.Replace("?", "ê")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseXML = ResponseXML.Replace("�", "ê")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#285;") Then
                            Try
                                ResponseXML = ResponseXML.Replace("?", "ĝ")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseXML = ResponseXML.Replace("�", "ĝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#293;") Then
                            Try
                                ResponseXML = ResponseXML.Replace("?", "ĥ")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseXML = ResponseXML.Replace("�", "ĥ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#238;") Then
                            Try
                                ResponseXML = ResponseXML.Replace("?", "î")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseXML = ResponseXML.Replace("�", "î")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#309;") Then
                            Try
                                ResponseXML = ResponseXML.Replace("?", "ĵ")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseXML = ResponseXML.Replace("�", "ĵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#244;") Then
                            Try
                                ResponseXML = ResponseXML.Replace("?", "ô")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseXML = ResponseXML.Replace("�", "ô")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#349;") Then
                            Try
                                ResponseXML = ResponseXML.Replace("?", "ŝ")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseXML = ResponseXML.Replace("�", "ŝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#251;") Then
                            Try
                                ResponseXML = ResponseXML.Replace("?", "û")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseXML = ResponseXML.Replace("�", "û")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#373;") Then
                            Try
                                ResponseXML = ResponseXML.Replace("?", "ŵ")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseXML = ResponseXML.Replace("�", "ŵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#375;") Then
                            Try
                                ResponseXML = ResponseXML.Replace("?", "ŷ")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseXML = ResponseXML.Replace("�", "ŷ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#7825;") Then
                            Try
                                ResponseXML = ResponseXML.Replace("?", "ẑ")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseXML = ResponseXML.Replace("�", "ẑ")
                            Catch ex As Exception
                            End Try
                        Else
                            ' When the name holds none of these references, every "?" in the reply
                            ' is removed outright, including any in narrations or other text.
                            ' U+FFFD characters are left in place on this path.
                            ResponseXML = ResponseXML.Replace("?", "")
                        End If
                    Catch ex As Exception

                    End Try

                    ' Any exception from HttpReplace is ignored, so a failure there still lets the
                    ' ledger go on to parsing.
                    Try
                        HttpReplace()
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    ' This path closes the progress bar, shows the connection error and turns
                    ' screen updating back on. It then leaves the method, so later ledgers are not
                    ' requested and no worksheet is added.
                    EndProgressBar()
                    MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try

                ' HttpReplace runs a second time for each ledger, here outside the request block,
                ' again with any exception ignored. The method passes it nothing and reads no
                ' value back from it.
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
                EndProgressBar()

                ' Ledger is still escaped at this point, so a name with "&" is shown with "&amp;",
                ' and accented letters appear as numeric references.
                WINCER_PF.processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")

                ' In VB, comparing a String with = Nothing is also true for "". An empty reply
                ' therefore skips just this ledger.
                If ResponseXML = Nothing Then
                    EndProgressBar()
                    Continue For
                End If


                Try
                    Dim input As String = ResponseXML
                    ' Encoded line breaks and &quot; are removed before parsing, so names reach
                    ' the grid on one line and without double quotes.
                    Dim pattern As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    Dim result As String = pattern.Replace(input, "")
                    ResponseXML = result
                Catch ex As Exception
                End Try

                ' Character code 5 is a control character that XML 1.0 does not allow, and
                ' XmlDocument rejects a document containing it. Turning it into a space lets such
                ' replies load.
                Try
                    ResponseXML = ResponseXML.Replace(Chr(5), " ")
                Catch ex As Exception
                End Try

                Try
                    Dim xmldoc As New XmlDocument()
                    Try
                        ' When the in-memory load fails, the fallback loads test_Db.XML from
                        ' pfFolderPath after GetNewXMLFile. That file is deleted near the end of a
                        ' run that reaches the formatting steps. If this second load also throws,
                        ' the catch at the end of the block reports it and skips the whole ledger.
                        xmldoc.Load(New StringReader(ResponseXML))
                    Catch ex As Exception
                        GetNewXMLFile(ResponseXML)
                        xmldoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                    End Try

                    ' Each VOUCHER under /ENVELOPE/BODY/DATA/COLLECTION is read in document order.
                    ' A reply without that path selects no nodes and adds nothing to the grid for
                    ' this ledger.
                    Dim Col As XmlNodeList = xmldoc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")
                    For Each coll As XmlNode In Col
                        ' The three voucher fields start as empty strings, so a missing node
                        ' leaves a blank cell rather than Nothing.
                        Dim VoucherDate = ""
                        Dim VoucherType = ""
                        Dim VoucherNumber = ""
                        ' CashLedgerDisplay is copied onto every row this voucher produces, so a
                        ' blank date appears on each of them.
                        Dim CashLedgerDisplay As String = Nothing
                        Try
                            ' A missing DATE or VOUCHERTYPENAME node makes InnerText throw, and
                            ' control reaches the catch below before the type test runs. Such a
                            ' voucher is kept, with whatever fields were read so far and blanks
                            ' for the rest.
                            VoucherDate = coll.SelectSingleNode("DATE").InnerText
                            VoucherType = coll.SelectSingleNode("VOUCHERTYPENAME").InnerText
                            Try
                                ' Only vouchers whose type text is exactly "Payment", case
                                ' included, go on to the grid. Continue For moves the enclosing
                                ' For Each to the next VOUCHER, so its date and entries are not
                                ' read.
                                If VoucherType = "Payment" Then

                                Else
                                    Continue For
                                End If
                            Catch ex As Exception
                            End Try
                            VoucherNumber = coll.SelectSingleNode("VOUCHERNUMBER").InnerText
                        Catch ex As Exception
                        End Try
                        Try
                            ' VoucherDate starts as "" and InnerText does not give Nothing, so the
                            ' first half of this Or is true and the block runs every time. An
                            ' empty DATE then throws on Substring and lands in the catch.
                            If VoucherDate IsNot Nothing Or VoucherDate <> "" Then
                                ' DATE is read with the year in characters 0 to 3, the month in 4
                                ' to 5 and the day in 6 to 7. CDate parses the day/month/year text
                                ' by the current culture and serves only as a check, because the
                                ' next line overwrites its result. The stored text is the day, the
                                ' month text from getMonthName and the year, separated by spaces.
                                ' If CDate throws, the catch builds the same text.
                                CashLedgerDisplay = CDate(VoucherDate.Substring(6, 2) & "/" & VoucherDate.Substring(4, 2) & "/" & VoucherDate.Substring(0, 4))
                                CashLedgerDisplay = VoucherDate.Substring(6, 2) & " " & getMonthName(VoucherDate.Substring(4, 2)) & " " & VoucherDate.Substring(0, 4)
                            End If
                        Catch ex As Exception
                            ' A DATE shorter than eight characters leaves the date blank.
                            If VoucherDate.Length >= 8 Then CashLedgerDisplay = VoucherDate.Substring(6, 2) & " " & getMonthName(VoucherDate.Substring(4, 2)) & " " & VoucherDate.Substring(0, 4)
                        End Try

                        Try
                            ' Setting ColumnCount to 6 before each row makes sure the six columns
                            ' exist the first time a row is added. Later calls leave the count as
                            ' it is.
                            DGV_DisplayExt.Refresh()
                            DGV_DisplayExt.ColumnCount = 6
                        Catch ex As Exception
                        End Try
                        ' The column layout is: 0 date text, 1 ledger name of the entry, 2 voucher
                        ' type, 3 voucher number, 4 amounts whose text held a minus sign, 5 all
                        ' other amounts. This row gets the voucher fields now and the first ledger
                        ' entry below.
                        DGV_DisplayExt.Rows.Add()
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = CashLedgerDisplay
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VoucherType
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VoucherNumber

                        ' c counts entries across all three entry lists of the voucher, not within
                        ' a single list. Only the very first entry found, from whichever list has
                        ' one, fills the row already added. Each later entry adds a new row that
                        ' repeats the date, type and number. A voucher with no entries in any list
                        ' keeps one row with a blank name and blank amounts.
                        Dim LedgerEntriesList As XmlNodeList = coll.SelectNodes("LEDGERENTRIES.LIST")
                        Dim c = 0
                        ' This loop has no Try of its own, unlike the two after it. An exception
                        ' here therefore reaches the catch at the end of the ledger, and the
                        ' remaining vouchers of that ledger are not read.
                        For Each LedgerEntry As XmlNode In LedgerEntriesList
                            If c = 0 Then
                                Dim LedgerName = ""
                                Dim LedgerAmount = ""
                                ' A missing LEDGERNAME leaves both values blank. A missing AMOUNT
                                ' keeps the name but leaves the amount blank; the blank then falls
                                ' into column 5, and the row is later dropped by the filter on
                                ' column E.
                                Try
                                    LedgerName = LedgerEntry.SelectSingleNode("LEDGERNAME").InnerText
                                    LedgerAmount = LedgerEntry.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerName
                                ' Any "-" in the amount text sends the amount to column 4, and
                                ' anything else goes to column 5. With "=", only the part between
                                ' the first and second "=" is kept. For "x = -₹ 960.00", Split(1)
                                ' is " -₹ 960.00", and removing "-₹ " leaves " 960.00". Without
                                ' "=", "-1500.00" becomes "1500.00". The cleanup after the ledger
                                ' loop strips whatever else is not a digit or a dot.
                                If LedgerAmount.Contains("-") Then
                                    If LedgerAmount.Contains("=") Then
                                        Dim Split() As String
                                        Split = LedgerAmount.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Split(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = LedgerAmount.Replace("-", "")
                                    End If
                                Else
                                    If LedgerAmount.Contains("=") Then
                                        Dim Split() As String
                                        Split = LedgerAmount.Split("=")
                                        ' The positive case removes " ₹ " only when it has a space
                                        ' on each side. A rupee sign without those spaces stays
                                        ' until the later cleanup strips it.
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Split(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = LedgerAmount
                                    End If
                                End If
                            Else

                                ' Each entry after the first gets its own row. Rows.Add appends,
                                ' so RowCount - 1 points to the row just added.
                                Try
                                    DGV_DisplayExt.Refresh()
                                    DGV_DisplayExt.ColumnCount = 6
                                Catch ex As Exception
                                End Try
                                DGV_DisplayExt.Rows.Add()
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = CashLedgerDisplay
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VoucherType
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VoucherNumber
                                Dim LedgerName = ""
                                Dim LedgerAmount = ""
                                Try
                                    LedgerName = LedgerEntry.SelectSingleNode("LEDGERNAME").InnerText
                                    LedgerAmount = LedgerEntry.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerName
                                If LedgerAmount.Contains("-") Then
                                    If LedgerAmount.Contains("=") Then
                                        Dim Split() As String
                                        Split = LedgerAmount.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Split(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = LedgerAmount.Replace("-", "")
                                    End If
                                Else
                                    If LedgerAmount.Contains("=") Then
                                        Dim Split() As String
                                        Split = LedgerAmount.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Split(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = LedgerAmount
                                    End If
                                End If
                            End If
                            c = c + 1
                        Next

                        ' Entries under ALLLEDGERENTRIES.LIST follow the same row rules and keep
                        ' counting with the same c. If LEDGERENTRIES.LIST already supplied the
                        ' first entry, each of these goes on a new row. An exception here ends
                        ' only this list for the voucher, and rows already added stay in place.
                        Try
                            Dim AllLedgerEntriesList As XmlNodeList = coll.SelectNodes("ALLLEDGERENTRIES.LIST")
                            For Each LedgerEntry As XmlNode In AllLedgerEntriesList

                                If c = 0 Then
                                    Dim LedgerName = ""
                                    Dim LedgerAmount = ""
                                    Try
                                        LedgerName = LedgerEntry.SelectSingleNode("LEDGERNAME").InnerText
                                        LedgerAmount = LedgerEntry.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerName
                                    If LedgerAmount.Contains("-") Then
                                        If LedgerAmount.Contains("=") Then
                                            Dim Split() As String
                                            Split = LedgerAmount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Split(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = LedgerAmount.Replace("-", "")
                                        End If
                                    Else
                                        If LedgerAmount.Contains("=") Then
                                            Dim Split() As String
                                            Split = LedgerAmount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Split(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = LedgerAmount
                                        End If
                                    End If
                                Else
                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 6
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows.Add()
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = CashLedgerDisplay
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VoucherType
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VoucherNumber
                                    Dim LedgerName = ""
                                    Dim LedgerAmount = ""
                                    Try
                                        LedgerName = LedgerEntry.SelectSingleNode("LEDGERNAME").InnerText
                                        LedgerAmount = LedgerEntry.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerName
                                    If LedgerAmount.Contains("-") Then
                                        If LedgerAmount.Contains("=") Then
                                            Dim Split() As String
                                            Split = LedgerAmount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Split(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = LedgerAmount.Replace("-", "")
                                        End If
                                    Else
                                        If LedgerAmount.Contains("=") Then
                                            Dim Split() As String
                                            Split = LedgerAmount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Split(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = LedgerAmount
                                        End If
                                    End If
                                End If
                                c = c + 1
                            Next
                        Catch ex As Exception
                        End Try

                        Try
                            ' Accounting allocations nested in each inventory entry are read with
                            ' the same row rules and still share c. A voucher whose entries appear
                            ' only here gets its first allocation on the initial row.
                            Dim AllLedgerEntriesList As XmlNodeList = coll.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                            For Each LedgerEntry As XmlNode In AllLedgerEntriesList

                                If c = 0 Then
                                    Dim LedgerName = ""
                                    Dim LedgerAmount = ""
                                    Try
                                        LedgerName = LedgerEntry.SelectSingleNode("LEDGERNAME").InnerText
                                        LedgerAmount = LedgerEntry.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerName
                                    If LedgerAmount.Contains("-") Then
                                        If LedgerAmount.Contains("=") Then
                                            Dim Split() As String
                                            Split = LedgerAmount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Split(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = LedgerAmount.Replace("-", "")
                                        End If
                                    Else
                                        If LedgerAmount.Contains("=") Then
                                            Dim Split() As String
                                            Split = LedgerAmount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Split(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = LedgerAmount
                                        End If
                                    End If
                                Else
                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 6
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows.Add()
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = CashLedgerDisplay
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VoucherType
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VoucherNumber
                                    Dim LedgerName = ""
                                    Dim LedgerAmount = ""
                                    Try
                                        LedgerName = LedgerEntry.SelectSingleNode("LEDGERNAME").InnerText
                                        LedgerAmount = LedgerEntry.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerName
                                    If LedgerAmount.Contains("-") Then
                                        If LedgerAmount.Contains("=") Then
                                            Dim Split() As String
                                            Split = LedgerAmount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Split(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = LedgerAmount.Replace("-", "")
                                        End If
                                    Else
                                        If LedgerAmount.Contains("=") Then
                                            Dim Split() As String
                                            Split = LedgerAmount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Split(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = LedgerAmount
                                        End If
                                    End If
                                End If
                                c = c + 1
                            Next
                        Catch ex As Exception
                        End Try

                    Next
                Catch ex As Exception
                    ' The message uses item.ToString, the name as it appears in the list rather
                    ' than the escaped Ledger. Rows added before the failure stay in the grid, and
                    ' the loop goes on to the next checked ledger.
                    MessageBox.Show("Error reading " & item.ToString & " Transactions: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Try
            Next

            Try
                ' Rows.Count covers the rows of every ledger read. Cells that were never written
                ' hold Nothing and are left alone.
                For i = 0 To DGV_DisplayExt.Rows.Count - 1
                    If DGV_DisplayExt.Rows(i).Cells(4).Value Is Nothing Then

                    Else
                        ' Cell 4 first loses its "-" signs, then every character that is not a
                        ' digit or "." is removed. For example, " 960.00" becomes "960.00" and
                        ' "1,500.00" becomes "1500.00". An empty string equals Nothing in VB, so
                        ' it skips the filter and is written back unchanged.
                        DGV_DisplayExt.Rows(i).Cells(4).Value = DGV_DisplayExt.Rows(i).Cells(4).Value.ToString.Replace("-", "")
                        Dim value As String = DGV_DisplayExt.Rows(i).Cells(4).Value
                        If value = Nothing Then

                        Else
                            For Each item In value
                                Select Case item
                                    ' Only the ten digits and the decimal point are kept. A
                                    ' thousands separator, a currency sign or a space is dropped,
                                    ' and a value with more than one dot keeps every dot.
                                    Case "0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c, "."c

                                        Exit Select

                                    Case Else
                                        ' Replace removes every copy of the character at once. The
                                        ' For Each still walks the text as it was when the loop
                                        ' began, so a character that comes up again later is
                                        ' simply replaced a second time with no effect.
                                        value = value.Replace(item, String.Empty)

                                        Exit Select
                                End Select
                            Next
                        End If

                        DGV_DisplayExt.Rows(i).Cells(4).Value = value

                    End If

                    If DGV_DisplayExt.Rows(i).Cells(5).Value Is Nothing Then

                    Else
                        ' Column 5 gets the same digit-and-dot filter. A "-" would be removed by
                        ' it too, although text containing one was already routed to column 4.
                        Dim NewValue As String = DGV_DisplayExt.Rows(i).Cells(5).Value
                        If NewValue = Nothing Then

                        Else
                            For Each item In NewValue
                                Select Case item
                                    Case "0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c, "."c

                                        Exit Select

                                    Case Else
                                        NewValue = NewValue.Replace(item, String.Empty)

                                        Exit Select
                                End Select
                            Next
                        End If

                        DGV_DisplayExt.Rows(i).Cells(5).Value = NewValue

                    End If

                Next
            Catch ex As Exception
            End Try

            ' This alignment affects only the grid's own display. The worksheet gets its own
            ' alignment after the paste.
            DGV_DisplayExt.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_DisplayExt.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            GFName = "CashLedger4RcptNature"

            ' A sheet is still added after the active one when there are no rows at all, whether
            ' because no ledgers were checked, the replies were empty or there were no Payment
            ' vouchers. It is named through ListOfSheetNames, cleared, and given the single text
            ' No Records Found.
            If DGV_DisplayExt.RowCount = 0 Then
                EndProgressBar()
                Try
                    Dim xlSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                    Dim SheetFName = "CashLedger4RcptNature"
                    Try
                        SheetFileName = ListOfSheetNames(SheetFName)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
                    Catch ex As Exception
                    End Try

                    ' The whole sheet range stays selected, so the bold setting two lines down
                    ' applies to every cell, including A1.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    ' Both Exit Sub statements end the method here, so EmpRow and the filtering
                    ' after the Try do not run for this sheet.
                    Exit Sub
                Catch ex As Exception
                End Try
                Exit Sub
            End If

            ' Worksheets.Add with only its After argument places the new sheet right after the
            ' active one and makes it active. Every ActiveSheet call below therefore acts on it.
            Dim excelSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            SheetAdded = True
            Dim SheetFileN = "CashLedger4RcptNature"
            Try
                ' ListOfSheetNames receives the base name, and its result becomes the sheet's name
                ' and is kept in SheetFileName. If naming fails, the sheet keeps the name Excel
                ' gave it.
                SheetFileName = ListOfSheetNames(SheetFileN)
                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
            Catch ex As Exception
            End Try

            Try
                ' Delimiters runs before any data is written, with any exception ignored.
                Delimiters()
            Catch ex As Exception
            End Try

            ' Row 1 receives the header text of each grid column, one cell per column, in grid
            ' order.
            For Coloum = 0 To (DGV_DisplayExt.Columns.Count - 1)
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, Coloum + 1) = DGV_DisplayExt.Columns(Coloum).HeaderText.ToString()
            Next

            Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            ' Missing.Value fills the optional second argument of Range, so the range is A1 alone
            ' and EntireRow bolds all of row 1.
            Dim misValue As Object = System.Reflection.Missing.Value
            With xlWorkSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True

                ' The grid rows reach the sheet through the system clipboard. Header text is left
                ' out and all cells are selected; the content is read as tab-separated Unicode
                ' text, put on the clipboard and pasted at A3, which leaves row 2 empty. Whatever
                ' the user had on the clipboard is replaced.
                DGV_DisplayExt.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_DisplayExt.SelectAll()

                Dim dataToPlace As String = TryCast(DGV_DisplayExt.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(dataToPlace, TextDataFormat.UnicodeText)

                Globals.ThisAddIn.Application.ActiveSheet.Range("A3").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Paste()
            End With

            ' releaseObject1 is given the local xlWorkSheet reference once the paste is done. The
            ' later steps reach the sheet again through ActiveSheet.
            releaseObject1(xlWorkSheet)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            ' The used-range alignment is set first. The header-row and whole-column settings
            ' after it override parts of it.
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft


            ' Selecting row 2 before setting FreezePanes freezes everything above it, so row 1
            ' stays in view while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            ' Row 1 is centred both ways and bolded, then the columns are autofitted again to the
            ' final content.
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).entirerow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()


            ' Each used column is visited in turn. Any column wider than 80 after the autofit is
            ' capped at 80 and set to wrap its text, so long ledger names grow in height instead
            ' of width.
            For columns = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, columns + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, columns + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, columns + 1).select()
            Next

            ' Selecting the entire column of A2 targets column A, and then columns D, E and F are
            ' right-aligned as well. These whole-column settings override the left alignment given
            ' to column A above and the centring of the header cells A1, D1, E1 and F1.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 1).select()
            Catch ex As Exception
            End Try

            ' Columns E and F hold grid columns 4 and 5, the amounts, and are given Excel's
            ' built-in Comma number style.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception
            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            EndProgressBar()

            ' test_Db.XML is the file the parse fallback may have written through GetNewXMLFile.
            ' It is removed only on this path, once the formatting has run.
            Try
                If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") = True Then
                    System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try

            ' FreezeHeaderRow and HormoniseColName run last, after the sheet holds data and is
            ' formatted; only the second has its exceptions ignored.
            FreezeHeaderRow()
            Try
                HormoniseColName()
            Catch ex As Exception
            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
        Catch ex As Exception
            ' Screen updating and alerts are restored on failure. Once the new sheet exists, the
            ' steps below still run on whichever sheet is active at that point.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            If Not SheetAdded Then Exit Sub

        End Try

        Try
            ' EmpRow runs both on the normal path and on the error path after the sheet was added.
            ' Any exception it raises is ignored.
            EmpRow()
        Catch ex As Exception

        End Try

        Dim Tot_Row As Integer
        ' UsedRange starts at row 1 because the headers were written there, so its row count
        ' equals the number of the last used row.
        Tot_Row = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        Try
            ' DisplayAlerts is set off again here because the error path above may have switched
            ' it back on, and the row delete below must not prompt.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

            ' Selection.AutoFilter switches filter buttons on for the data around A1. The
            ' Range.AutoFilter call below then sets the criterion.
            Globals.ThisAddIn.Application.Selection.AutoFilter()

            ' Rows 2 to Tot_Row are selected before the filter is applied. The criterion "=" on
            ' field 5, column E, leaves visible only the rows whose E cell is blank. Deleting the
            ' selection then removes those visible rows, while hidden rows that carry an amount
            ' survive. Rows whose entry had no minus sign, and the empty row 2, are removed this
            ' way.
            Globals.ThisAddIn.Application.ActiveSheet.Rows("2" & ":" & Tot_Row & "").Select()

            'Selecting the specified rows of the worksheet (Uses Universal Macro Code)

            Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$F$" & Tot_Row & "").AutoFilter(Field:=5, _
                Criteria1:="=")

            'Deleting the specified rows (Uses Universal Macro Code)
            Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlUp)
            ' ShowAllData clears the criterion so the remaining rows reappear. The filter buttons
            ' stay on row 1.
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.ActiveSheet.ShowAllData()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

            ' Column F, holding the amounts without a minus sign, is deleted, and the E header is
            ' overwritten with Amount. The sheet then keeps a single amount column, filled from
            ' grid column 4.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("F:F").Delete()
            Globals.ThisAddIn.Application.ActiveSheet.Range("E1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Amount"
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        Catch ex As Exception
        End Try
    End Sub
End Class
