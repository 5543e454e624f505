' Builds an Excel worksheet of voucher entries for the ledgers ticked in Chk_ListOfLedgers, using
' XML export requests handled by Response_TallyRequest. For each ticked ledger, the name is
' escaped and a request for its vouchers from 1 April of gReMinVal to 31 March of gReMaxVal is put
' into the shared RequestXML field. The reply is then repaired, parsed and flattened into
' DGV_DisplayExt, one row per ledger entry. An optional ODBC lookup fills the parent and primary
' group columns. The grid is then pasted through the clipboard onto a new sheet, where rows are
' filtered on the negative-amount column, unused columns are dropped and the layout is formatted.
Imports System.IO
Imports System.Xml
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports Microsoft.Office.Interop
Imports System.Data.SqlClient
Imports System.Management
Imports System.Text.RegularExpressions
Imports Newtonsoft.Json
Imports Microsoft.Win32

Partial Public Class Frm_Audit_Exceptions
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the whole extraction in one pass and writes into whichever workbook is active. It reads
    ''' the shared fields gReMinVal, gReMaxVal, GFName and pfFolderPath, and writes Ledger, Tr_Led,
    ''' RequestXML, SheetFileName and Tr_Bal, so the period and file name must be set before it is
    ''' called. Nearly every step has its own Try with an empty Catch, so a failing step is skipped
    ''' and the run goes on, except where a Catch exits.
    ''' </summary>
    Private Sub ListOfLedgersDetails4VouchersFixedAssets()

        ' Turning off screen updating and the display alerts of Excel
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        Try
            ' Errors from SelectAll are ignored; the loop below works from whatever
            ' Chk_ListOfLedgers.CheckedItems holds afterwards.
            Call SelectAll(Chk_ListOfLedgers)
        Catch ex As Exception

        End Try

        ' The grid is a staging table: rows from every ticked ledger pile up in it and it is
        ' cleared only here, so a rerun starts empty. Nothing is bound to it afterwards; every row
        ' is added by hand.
        DGV_DisplayExt.Rows.Clear()
        DGV_DisplayExt.DataSource = Nothing

        Dim strResponseAllInenventoryDetails As String

        Try
            ' The progress display is started once here but ended after each ledger's request, and
            ' again on every exit path.
            Call StartProgressBar1()
            strResponseAllInenventoryDetails = Nothing
            RequestXML = Nothing
            ' Each checked item's text is the ledger name. Tr_Led keeps it as shown, while Ledger
            ' is rewritten below into the escaped form used both in the request and in the status
            ' message.
            For Each itm As Object In Chk_ListOfLedgers.CheckedItems

                Ledger = itm.ToString()
                Tr_Led = Ledger

                ' Ledger is spliced into the XML request, so &, < and > must become &amp;, &lt; and
                ' &gt;, and non-ASCII letters are sent as decimal character references. For
                ' example, Â is U+00C2, hence &#194;. Each check below runs in turn, so every listed
                ' character found is replaced.
                If Ledger.Contains("&") Then
                    Try
                        Ledger = Ledger.Replace("&", "&amp;")
                    Catch ex As Exception

                    End Try
                End If
                ' This must come after the & pass: in the other order, &lt; would turn into
                ' &amp;lt;. For the same reason, the &#…; references added further down are not
                ' touched by the & pass.
                Ledger = Ledger.Replace("<", "&lt;").Replace(">", "&gt;")
                ' Double quotes are dropped rather than escaped, because the name sits between
                ' quote characters inside CHILDOF. A ledger written as Main "A" is therefore
                ' requested as Main A.
                If Ledger.Contains("""") Then
                    Try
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
                    ' Both branches build the same request text. It asks for the exploded,
                    ' XML-format collection of vouchers whose parent is the escaped ledger name,
                    ' with the date window written as dd/mm/yyyy. For gReMinVal 2022 and gReMaxVal
                    ' 2023, that is 01/04/2022 to 31/03/2023. The FETCH list requests fields
                    ' including DATE and ALLLEDGERENTRIES.LIST.
                    If Rb_TallyGateway.Checked Then
                        RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>Vouchers of Party</ID></HEADER><BODY><DESC><STATICVARIABLES><EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=""Date"">""01/04/" & gReMinVal & """</SVFROMDATE><SVTODATE TYPE=""Date"">""31/03/" & gReMaxVal & """</SVTODATE></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No""><TYPE>VOUCHERS:LEDGER</TYPE><CHILDOF>""" & Ledger & """</CHILDOF><FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                    ElseIf Rb_Custom.Checked Then
                        RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>Vouchers of Party</ID></HEADER><BODY><DESC><STATICVARIABLES><EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=""Date"">""01/04/" & gReMinVal & """</SVFROMDATE><SVTODATE TYPE=""Date"">""31/03/" & gReMaxVal & """</SVTODATE></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No""><TYPE>VOUCHERS:LEDGER</TYPE><CHILDOF>""" & Ledger & """</CHILDOF><FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                    End If

                    ' The request is not passed as an argument; RequestXML is assigned just before
                    ' this call. The reply replaces the previous ledger's text.
                    strResponseAllInenventoryDetails = Nothing
                    strResponseAllInenventoryDetails = Response_TallyRequest()

                    Try
                        ' The ElseIf chain picks the first listed reference found in the escaped
                        ' name. It turns every '?' and every placeholder character in the whole
                        ' reply, including text outside names, into that one letter. For a ledger
                        ' named Fête, each of them becomes ê. A name with two different listed
                        ' letters gets only the first one in this order.
                        If Ledger.Contains("&#194;") Then
                            Try
                                strResponseAllInenventoryDetails = strResponseAllInenventoryDetails.Replace("?", "Â")
                            Catch ex As Exception

                            End Try
                            Try
                                strResponseAllInenventoryDetails = strResponseAllInenventoryDetails.Replace("�", "Â")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#264;") Then
                            Try
                                strResponseAllInenventoryDetails = strResponseAllInenventoryDetails.Replace("?", "Ĉ")
                            Catch ex As Exception

                            End Try
                            Try
                                strResponseAllInenventoryDetails = strResponseAllInenventoryDetails.Replace("�", "Ĉ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#202;") Then
                            Try
                                strResponseAllInenventoryDetails = strResponseAllInenventoryDetails.Replace("?", "Ê")
                            Catch ex As Exception

                            End Try
                            Try
                                strResponseAllInenventoryDetails = strResponseAllInenventoryDetails.Replace("�", "Ê")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#284;") Then
                            Try
                                strResponseAllInenventoryDetails = strResponseAllInenventoryDetails.Replace("?", "Ĝ")
                            Catch ex As Exception

                            End Try
                            Try
                                strResponseAllInenventoryDetails = strResponseAllInenventoryDetails.Replace("�", "Ĝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#292;") Then
                            Try
                                strResponseAllInenventoryDetails = strResponseAllInenventoryDetails.Replace("?", "Ĥ")
                            Catch ex As Exception

                            End Try
                            Try
                                strResponseAllInenventoryDetails = strResponseAllInenventoryDetails.Replace("�", "Ĥ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#206;") Then
                            Try
                                strResponseAllInenventoryDetails = strResponseAllInenventoryDetails.Replace("?", "Î")
                            Catch ex As Exception

                            End Try
                            Try
                                strResponseAllInenventoryDetails = strResponseAllInenventoryDetails.Replace("�", "Î")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#308;") Then
                            Try
                                strResponseAllInenventoryDetails = strResponseAllInenventoryDetails.Replace("?", "Ĵ")
                            Catch ex As Exception

                            End Try
                            Try
                                strResponseAllInenventoryDetails = strResponseAllInenventoryDetails.Replace("�", "Ĵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#212;") Then
                            Try
                                strResponseAllInenventoryDetails = strResponseAllInenventoryDetails.Replace("?", "Ô")
                            Catch ex As Exception

                            End Try
                            Try
                                strResponseAllInenventoryDetails = strResponseAllInenventoryDetails.Replace("�", "Ô")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#348;") Then
                            Try
                                strResponseAllInenventoryDetails = strResponseAllInenventoryDetails.Replace("?", "Ŝ")
                            Catch ex As Exception

                            End Try
                            Try
                                strResponseAllInenventoryDetails = strResponseAllInenventoryDetails.Replace("�", "Ŝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#219;") Then
                            Try
                                strResponseAllInenventoryDetails = strResponseAllInenventoryDetails.Replace("?", "Û")
                            Catch ex As Exception

                            End Try
                            Try
                                strResponseAllInenventoryDetails = strResponseAllInenventoryDetails.Replace("�", "Û")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#372;") Then
                            Try
                                strResponseAllInenventoryDetails = strResponseAllInenventoryDetails.Replace("?", "Ŵ")
                            Catch ex As Exception

                            End Try
                            Try
                                strResponseAllInenventoryDetails = strResponseAllInenventoryDetails.Replace("�", "Ŵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#374;") Then
                            Try
                                strResponseAllInenventoryDetails = strResponseAllInenventoryDetails.Replace("?", "Ŷ")
                            Catch ex As Exception

                            End Try
                            Try
                                strResponseAllInenventoryDetails = strResponseAllInenventoryDetails.Replace("�", "Ŷ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#7824;") Then
                            Try
                                strResponseAllInenventoryDetails = strResponseAllInenventoryDetails.Replace("?", "Ẑ")
                            Catch ex As Exception

                            End Try
                            Try
                                strResponseAllInenventoryDetails = strResponseAllInenventoryDetails.Replace("�", "Ẑ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#226;") Then
                            Try
                                strResponseAllInenventoryDetails = strResponseAllInenventoryDetails.Replace("?", "â")
                            Catch ex As Exception

                            End Try
                            Try
                                strResponseAllInenventoryDetails = strResponseAllInenventoryDetails.Replace("�", "â")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#265;") Then
                            Try
                                strResponseAllInenventoryDetails = strResponseAllInenventoryDetails.Replace("?", "ĉ")
                            Catch ex As Exception

                            End Try
                            Try
                                strResponseAllInenventoryDetails = strResponseAllInenventoryDetails.Replace("�", "ĉ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#234;") Then
                            Try
                                strResponseAllInenventoryDetails = strResponseAllInenventoryDetails.Replace("?", "ê")
                            Catch ex As Exception

                            End Try
                            Try
                                strResponseAllInenventoryDetails = strResponseAllInenventoryDetails.Replace("�", "ê")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#285;") Then
                            Try
                                strResponseAllInenventoryDetails = strResponseAllInenventoryDetails.Replace("?", "ĝ")
                            Catch ex As Exception

                            End Try
                            Try
                                strResponseAllInenventoryDetails = strResponseAllInenventoryDetails.Replace("�", "ĝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#293;") Then
                            Try
                                strResponseAllInenventoryDetails = strResponseAllInenventoryDetails.Replace("?", "ĥ")
                            Catch ex As Exception

                            End Try
                            Try
                                strResponseAllInenventoryDetails = strResponseAllInenventoryDetails.Replace("�", "ĥ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#238;") Then
                            Try
                                strResponseAllInenventoryDetails = strResponseAllInenventoryDetails.Replace("?", "î")
                            Catch ex As Exception

                            End Try
                            Try
                                strResponseAllInenventoryDetails = strResponseAllInenventoryDetails.Replace("�", "î")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#309;") Then
                            Try
                                strResponseAllInenventoryDetails = strResponseAllInenventoryDetails.Replace("?", "ĵ")
                            Catch ex As Exception

                            End Try
                            Try
                                strResponseAllInenventoryDetails = strResponseAllInenventoryDetails.Replace("�", "ĵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#244;") Then
                            Try
                                strResponseAllInenventoryDetails = strResponseAllInenventoryDetails.Replace("?", "ô")
                            Catch ex As Exception

                            End Try
                            Try
                                strResponseAllInenventoryDetails = strResponseAllInenventoryDetails.Replace("�", "ô")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#349;") Then
                            Try
                                strResponseAllInenventoryDetails = strResponseAllInenventoryDetails.Replace("?", "ŝ")
                            Catch ex As Exception

                            End Try
                            Try
                                strResponseAllInenventoryDetails = strResponseAllInenventoryDetails.Replace("�", "ŝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#251;") Then
                            Try
                                strResponseAllInenventoryDetails = strResponseAllInenventoryDetails.Replace("?", "û")
                            Catch ex As Exception

                            End Try
                            Try
                                strResponseAllInenventoryDetails = strResponseAllInenventoryDetails.Replace("�", "û")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#373;") Then
                            Try
                                strResponseAllInenventoryDetails = strResponseAllInenventoryDetails.Replace("?", "ŵ")
                            Catch ex As Exception

                            End Try
                            Try
                                strResponseAllInenventoryDetails = strResponseAllInenventoryDetails.Replace("�", "ŵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#375;") Then
                            Try
                                strResponseAllInenventoryDetails = strResponseAllInenventoryDetails.Replace("?", "ŷ")
                            Catch ex As Exception

                            End Try
                            Try
                                strResponseAllInenventoryDetails = strResponseAllInenventoryDetails.Replace("�", "ŷ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#7825;") Then
                            Try
                                strResponseAllInenventoryDetails = strResponseAllInenventoryDetails.Replace("?", "ẑ")
                            Catch ex As Exception

                            End Try
                            Try
                                strResponseAllInenventoryDetails = strResponseAllInenventoryDetails.Replace("�", "ẑ")
                            Catch ex As Exception

                            End Try
                        Else
                            ' When the name has none of the listed letters, '?' is deleted from
                            ' the whole reply and the other placeholder is left alone. If the
                            ' reply is Nothing, Replace throws here or above; the enclosing Try
                            ' swallows the error and the Nothing test further down skips the
                            ' ledger.
                            strResponseAllInenventoryDetails = strResponseAllInenventoryDetails.Replace("?", "")
                        End If
                    Catch ex As Exception

                    End Try

                    Try
                        ' HttpReplace takes no arguments, so it cannot change the local reply
                        ' string; whatever it does goes through shared state, and its errors are
                        ' ignored.
                        Call HttpReplace()
                    Catch ex As Exception

                    End Try
                Catch ex As Exception
                    ' Only building the request and calling Response_TallyRequest can reach this
                    ' Catch, because the replacement steps have their own. It ends the whole run:
                    ' rows gathered for earlier ledgers stay in the grid and no sheet is written.
                    Call EndProgressBar()
                    MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try

                Try
                    Call HttpReplace()
                Catch ex As Exception

                End Try
                Call EndProgressBar()
                ' Ledger holds the escaped name here, so a ledger with & in its name is shown with
                ' &amp; in the message.
                WINCER_PF.processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")

                ' In VB a String compared with Nothing also matches "", so an empty response
                ' counts too. This skips only this ledger; later ledgers are still queried.
                If strResponseAllInenventoryDetails = Nothing Then
                    Call EndProgressBar()
                    Continue For
                End If

                Try
                    Dim strNew1 As String = strResponseAllInenventoryDetails
                    ' Encoded line breaks and &quot; entities are removed before parsing, e.g.
                    ' "a&#13;&#10;b" becomes "ab". As a result, the grid text carries no line
                    ' breaks or quote characters from these entities.
                    Dim MyRegex As New Regex(("&#13;&#10;|&#10;|&#13;|&quot;"), RegexOptions.Compiled)
                    Dim strNew As String = MyRegex.Replace(strNew1, "")
                    strResponseAllInenventoryDetails = strNew
                Catch ex As Exception

                End Try

                Try
                    ' Character 5 is a control character that XML 1.0 does not allow in a
                    ' document, so XmlDocument.Load would reject the reply; turning it into a
                    ' space keeps the text loadable.
                    strResponseAllInenventoryDetails = strResponseAllInenventoryDetails.Replace(Chr(5), " ")
                Catch ex As Exception

                End Try

                Try
                    ' Create the XmlDocument.
                    Dim xmlDoc As New XmlDocument()
                    Try
                        ' Parsing straight from the string is tried first. If that fails, the
                        ' reply is passed to GetNewXMLFile and the document is loaded from
                        ' test_Db.XML under pfFolderPath instead; that same path is deleted after
                        ' the sheet is built. If the fallback load also throws, the outer Catch
                        ' skips every voucher of this ledger.
                        xmlDoc.Load(New StringReader(strResponseAllInenventoryDetails))
                    Catch ex As Exception
                        GetNewXMLFile(strResponseAllInenventoryDetails)
                        xmlDoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                    End Try

                    Dim VoucherNodes As XmlNodeList
                    Dim VoucherDate As String
                    Dim VoucherType As String
                    Dim VoucherNumber As String
                    Dim strDate As String

                    ' The XPath is absolute, so only VOUCHER elements under
                    ' ENVELOPE/BODY/DATA/COLLECTION count. A reply with another shape gives an
                    ' empty list and adds no rows for this ledger.
                    VoucherNodes = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")

                    For Each node As XmlNode In VoucherNodes
                        ' The fields are reset for each voucher, so a failed read below leaves
                        ' blanks rather than the previous voucher's values; Optional1 starts as NO
                        ' so that no prefix is added unless ISOPTIONAL is read.
                        VoucherDate = ""
                        VoucherType = ""
                        VoucherNumber = ""
                        strDate = Nothing
                        Dim Optional1 As String = "NO"
                        Try
                            ' The four reads share one Try and run in this order. A missing
                            ' element makes SelectSingleNode return Nothing and InnerText throw,
                            ' so every later field keeps its reset value. For example, without
                            ' VOUCHERTYPENAME the type and number stay empty and ISOPTIONAL is
                            ' never read.
                            VoucherDate = node.SelectSingleNode("DATE").InnerText
                            VoucherType = node.SelectSingleNode("VOUCHERTYPENAME").InnerText
                            VoucherNumber = node.SelectSingleNode("VOUCHERNUMBER").InnerText
                            Optional1 = node.SelectSingleNode("ISOPTIONAL").InnerText
                            ' LCase makes the test case-insensitive, so YES and yes both mark the
                            ' voucher; number 45 is then shown as (Optional) 45.
                            If LCase(Optional1) = LCase("Yes") Then
                                VoucherNumber = "(Optional) " & VoucherNumber
                            End If
                        Catch ex As Exception

                        End Try
                        Try
                            ' DATE is read as yyyymmdd: characters 0–3 are the year, 4–5 the month
                            ' and 6–7 the day, shown as "dd <month name> yyyy". The CDate result
                            ' is overwritten on the next line and the Catch builds the same text,
                            ' so a date CDate rejects still appears. An empty DATE is skipped; one
                            ' shorter than 8 characters throws in the Catch as well. That ends
                            ' processing of the remaining vouchers of this ledger.
                            If VoucherDate IsNot Nothing AndAlso Not VoucherDate = "" Then
                                strDate = CDate(VoucherDate.Substring(6, 2) & "/" & VoucherDate.Substring(4, 2) & "/" & VoucherDate.Substring(0, 4))
                                strDate = VoucherDate.Substring(6, 2) & " " & getMonthName(VoucherDate.Substring(4, 2)) & " " & VoucherDate.Substring(0, 4)
                            End If
                        Catch ex As Exception
                            strDate = VoucherDate.Substring(6, 2) & " " & getMonthName(VoucherDate.Substring(4, 2)) & " " & VoucherDate.Substring(0, 4)
                        End Try
                        Try
                            DGV_DisplayExt.Refresh()
                            ' Setting ColumnCount to 8 before each Rows.Add ensures the eight
                            ' columns written below exist. Column 0 is the date, 1 the ledger
                            ' name, 2 the voucher type, 3 the voucher number, 4 negative amounts
                            ' and 5 other amounts; 6 and 7 are filled by the optional ODBC lookup.
                            DGV_DisplayExt.ColumnCount = 8
                        Catch ex As Exception

                        End Try

                        'Header row of the voucher....
                        Me.DGV_DisplayExt.Rows.Add()
                        ' Rows(RowCount - 1) is the row just added. The same index pattern targets
                        ' the newest row everywhere below, so rows must only ever be appended.
                        Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(0).Value = strDate
                        Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(2).Value = VoucherType
                        Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(3).Value = VoucherNumber

                        'Ledger Info of the voucher....
                        Dim LedgerNodes As XmlNodeList = node.SelectNodes("LEDGERENTRIES.LIST")
                        ' i counts entries across all three entry lists of this voucher and is not
                        ' reset between them. Only the first entry found, whichever list it is in,
                        ' fills the header row; each later entry gets a new row that repeats the
                        ' date, type and number. A voucher with one ALLLEDGERENTRIES entry and two
                        ' inventory allocations gives three rows. A voucher with no entries keeps
                        ' one header row with a blank name and amount.
                        Dim i As Integer = 0
                        'Processing the Ledger
                        For Each Ledgernode As XmlNode In LedgerNodes
                            If i = 0 Then
                                Dim LedgerField As String = ""
                                Dim LedgerCrOrDr As String = ""
                                Try
                                    ' If LEDGERNAME is missing, both fields stay empty; if only
                                    ' AMOUNT is missing, the name is kept. Either way the empty
                                    ' amount has no '-', so it lands in column 5 as an empty
                                    ' value.
                                    LedgerField = Ledgernode.SelectSingleNode("LEDGERNAME").InnerText
                                    LedgerCrOrDr = Ledgernode.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try

                                Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerField

                                ' A '-' anywhere in the amount text sends it to column 4;
                                ' otherwise it goes to column 5. With '=', only the text between
                                ' the first and any second '=' is kept, then the currency prefix
                                ' is removed. So 'x = -₹ 8200.00' leaves ' 8200.00' and 'x = ₹
                                ' 50.00' leaves '50.00'. Without '=', '-1500.00' becomes '1500.00'
                                ' in column 4.
                                If LedgerCrOrDr.Contains("-") Then
                                    If LedgerCrOrDr.Contains("=") Then
                                        Dim arr As String() = LedgerCrOrDr.Split("="c)
                                        Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(4).Value = (arr(1).Replace("-₹ ", ""))
                                    Else
                                        Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(4).Value = LedgerCrOrDr.Replace("-", "")
                                    End If
                                Else
                                    'Cr
                                    If LedgerCrOrDr.Contains("=") Then
                                        Dim arr As String() = LedgerCrOrDr.Split("="c)
                                        Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(5).Value = (arr(1).Replace(" ₹ ", ""))
                                    Else
                                        Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(5).Value = LedgerCrOrDr
                                    End If
                                End If
                            Else

                                Try
                                    DGV_DisplayExt.Refresh()
                                    DGV_DisplayExt.ColumnCount = 8
                                Catch ex As Exception

                                End Try

                                ' Repeating the voucher's date, type and number keeps each row
                                ' self-contained, so rows that survive the later filter on the
                                ' sheet still show which voucher they belong to.
                                Me.DGV_DisplayExt.Rows.Add()
                                Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(0).Value = strDate
                                Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(2).Value = VoucherType
                                Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(3).Value = VoucherNumber

                                Dim LedgerField As String = ""
                                Dim LedgerCrOrDr As String = ""
                                Try
                                    LedgerField = Ledgernode.SelectSingleNode("LEDGERNAME").InnerText
                                    LedgerCrOrDr = Ledgernode.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try

                                Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerField

                                If LedgerCrOrDr.Contains("-") Then
                                    If LedgerCrOrDr.Contains("=") Then
                                        Dim arr As String() = LedgerCrOrDr.Split("="c)
                                        Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(4).Value = (arr(1).Replace("-₹ ", ""))
                                    Else
                                        Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(4).Value = LedgerCrOrDr.Replace("-", "")
                                    End If
                                Else
                                    'Cr
                                    If LedgerCrOrDr.Contains("=") Then
                                        Dim arr As String() = LedgerCrOrDr.Split("="c)
                                        Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(5).Value = (arr(1).Replace(" ₹ ", ""))
                                    Else
                                        Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(5).Value = LedgerCrOrDr
                                    End If
                                End If
                            End If
                            i += 1
                        Next

                        'Processing the AllLedger
                        Try
                            ' ALLLEDGERENTRIES.LIST entries carry on with the same count i. This
                            ' list has its own Try, so a failure here drops only the rest of this
                            ' list, and the inventory allocations are still read.
                            Dim AllLedgerNodes As XmlNodeList = node.SelectNodes("ALLLEDGERENTRIES.LIST")
                            For Each Ledgernode As XmlNode In AllLedgerNodes
                                If i = 0 Then
                                    Dim LedgerField As String = ""
                                    Dim LedgerCrOrDr As String = ""
                                    Try
                                        LedgerField = Ledgernode.SelectSingleNode("LEDGERNAME").InnerText
                                        LedgerCrOrDr = Ledgernode.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try

                                    Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerField

                                    If LedgerCrOrDr.Contains("-") Then
                                        If LedgerCrOrDr.Contains("=") Then
                                            Dim arr As String() = LedgerCrOrDr.Split("="c)
                                            Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(4).Value = (arr(1).Replace("-₹ ", ""))
                                        Else
                                            Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(4).Value = LedgerCrOrDr.Replace("-", "")
                                        End If
                                    Else
                                        'Cr
                                        If LedgerCrOrDr.Contains("=") Then
                                            Dim arr As String() = LedgerCrOrDr.Split("="c)
                                            Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(5).Value = (arr(1).Replace(" ₹ ", ""))
                                        Else
                                            Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(5).Value = LedgerCrOrDr
                                        End If
                                    End If
                                Else

                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 8
                                    Catch ex As Exception

                                    End Try

                                    Me.DGV_DisplayExt.Rows.Add()
                                    Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(0).Value = strDate
                                    Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(2).Value = VoucherType
                                    Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(3).Value = VoucherNumber

                                    Dim LedgerField As String = ""
                                    Dim LedgerCrOrDr As String = ""
                                    Try
                                        LedgerField = Ledgernode.SelectSingleNode("LEDGERNAME").InnerText
                                        LedgerCrOrDr = Ledgernode.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try

                                    Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerField

                                    If LedgerCrOrDr.Contains("-") Then
                                        If LedgerCrOrDr.Contains("=") Then
                                            Dim arr As String() = LedgerCrOrDr.Split("="c)
                                            Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(4).Value = (arr(1).Replace("-₹ ", ""))
                                        Else
                                            Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(4).Value = LedgerCrOrDr.Replace("-", "")
                                        End If
                                    Else
                                        'Cr
                                        If LedgerCrOrDr.Contains("=") Then
                                            Dim arr As String() = LedgerCrOrDr.Split("="c)
                                            Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(5).Value = (arr(1).Replace(" ₹ ", ""))
                                        Else
                                            Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(5).Value = LedgerCrOrDr
                                        End If
                                    End If
                                End If
                                i += 1
                            Next
                        Catch ex As Exception

                        End Try

                        'Processing the AllInventory of Ledger
                        Try
                            ' Ledger lines nested under inventory entries are reached through
                            ' ACCOUNTINGALLOCATIONS.LIST below ALLINVENTORYENTRIES.LIST; each one
                            ' gets a row by the same first-entry rule and amount routing as the
                            ' lists above.
                            Dim AllInventoryEntries As XmlNodeList = node.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                            For Each InventoryEntriesNode As XmlNode In AllInventoryEntries
                                If i = 0 Then
                                    Dim LedgerField As String = ""
                                    Dim LedgerCrOrDr As String = ""
                                    Try
                                        LedgerField = InventoryEntriesNode.SelectSingleNode("LEDGERNAME").InnerText
                                        LedgerCrOrDr = InventoryEntriesNode.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try

                                    Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerField

                                    If LedgerCrOrDr.Contains("-") Then
                                        If LedgerCrOrDr.Contains("=") Then
                                            Dim arr As String() = LedgerCrOrDr.Split("="c)
                                            Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(4).Value = (arr(1).Replace("-₹ ", ""))
                                        Else
                                            Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(4).Value = LedgerCrOrDr.Replace("-", "")
                                        End If
                                    Else
                                        'Cr
                                        If LedgerCrOrDr.Contains("=") Then
                                            Dim arr As String() = LedgerCrOrDr.Split("="c)
                                            Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(5).Value = (arr(1).Replace(" ₹ ", ""))
                                        Else
                                            Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(5).Value = LedgerCrOrDr
                                        End If
                                    End If
                                Else

                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 8
                                    Catch ex As Exception

                                    End Try

                                    Me.DGV_DisplayExt.Rows.Add()
                                    Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(0).Value = strDate
                                    Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(2).Value = VoucherType
                                    Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(3).Value = VoucherNumber

                                    Dim LedgerField As String = ""
                                    Dim LedgerCrOrDr As String = ""
                                    Try
                                        LedgerField = InventoryEntriesNode.SelectSingleNode("LEDGERNAME").InnerText
                                        LedgerCrOrDr = InventoryEntriesNode.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try

                                    Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerField

                                    If LedgerCrOrDr.Contains("-") Then
                                        If LedgerCrOrDr.Contains("=") Then
                                            Dim arr As String() = LedgerCrOrDr.Split("="c)
                                            Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(4).Value = (arr(1).Replace("-₹ ", ""))
                                        Else
                                            Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(4).Value = LedgerCrOrDr.Replace("-", "")
                                        End If
                                    Else
                                        'Cr
                                        If LedgerCrOrDr.Contains("=") Then
                                            Dim arr As String() = LedgerCrOrDr.Split("="c)
                                            Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(5).Value = (arr(1).Replace(" ₹ ", ""))
                                        Else
                                            Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(5).Value = LedgerCrOrDr
                                        End If
                                    End If

                                End If
                                i += 1
                            Next
                        Catch ex As Exception

                        End Try

                    Next

                Catch ex As Exception

                End Try
            Next

            ' The group lookup runs once, after all ledgers are gathered, and only when either
            ' checkbox is ticked. Otherwise columns 6 and 7 stay empty and are removed from the
            ' sheet later.
            If Chk_Parent.Checked Or Chk_PrimaryGroup.Checked Then
                Try
                    Dim con As New Odbc.OdbcConnection
                    Dim dt As New DataTable

                    Try
                        ' IntPtr.Size gives the process bitness: 4 bytes selects the 32-bit DSN
                        ' and 8 bytes the 64-bit one; both point at the local machine.
                        If IntPtr.Size = 4 Then
                            'Size is 4 bytes therefore this is a 32bit process
                            con = New Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                        ElseIf IntPtr.Size = 8 Then
                            'Size is 8 bytes therefore this is a 64bit process
                            con = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                        End If
                    Catch ex As Exception

                    End Try

                    Dim Query1 As String = ""
                    ' The query returns every ledger with its parent and primary group, not only
                    ' the ticked ones, because grid column 1 holds the names of all ledgers posted
                    ' in the fetched vouchers.
                    Query1 = "Select $Name,$Parent,$_PrimaryGroup from ListofAllLedgers"

                    ' Open sits outside the inner Try, so a connection failure jumps to the outer
                    ' Catch and skips the lookup. Once the connection is open, Finally closes and
                    ' disposes it even if Fill throws.
                    con.Open()
                    Try
                        Dim da As New Odbc.OdbcDataAdapter(Query1, con)
                        da.Fill(dt)
                    Finally
                        con.Close()
                        con.Dispose()
                    End Try

                    ' Matching is a nested scan: each fetched ledger is compared, ignoring case,
                    ' with column 1 of every grid row, so 2,000 ledgers against 5,000 rows means
                    ' 10 million comparisons. A later ledger with the same lowercased name
                    ' overwrites earlier matches. Any exception ends the lookup, leaving rows not
                    ' yet matched blank in columns 6 and 7.
                    For Each dRow As DataRow In dt.Rows
                        For i1 As Integer = 0 To DGV_DisplayExt.RowCount - 1
                            If LCase(dRow(0)) = LCase(DGV_DisplayExt.Rows(i1).Cells.Item(1).Value) Then
                                DGV_DisplayExt.Rows(i1).Cells.Item(6).Value = dRow(1)
                                DGV_DisplayExt.Rows(i1).Cells.Item(7).Value = dRow(2)
                            End If
                        Next
                    Next
                Catch ex As Exception

                End Try
            End If

            ' For the Debit and Credit values keeping only the digits and the decimal point
            Try
                For i As Integer = 0 To Me.DGV_DisplayExt.Rows.Count - 1
                    ' Column 4 first loses every '-'. The walk below then keeps only digits and
                    ' '.', so '1,23,456.00 Dr' becomes '123456.00'.
                    If Not DGV_DisplayExt.Rows(i).Cells.Item(4).Value Is Nothing Then
                        DGV_DisplayExt.Rows(i).Cells.Item(4).Value = DGV_DisplayExt.Rows(i).Cells.Item(4).Value.ToString.Replace("-", "")

                        Dim s As String = DGV_DisplayExt.Rows(i).Cells.Item(4).Value
                        If Not s = Nothing Then
                            Dim characters As String = s
                            ' The index walks the unchanged copy characters while s shrinks. Each
                            ' Replace removes every copy of that character at once, so meeting the
                            ' same character again changes nothing. A value that is Nothing or
                            ' empty skips the walk and is written back as it was.
                            Dim cIndex As Integer = 0
                            While cIndex < characters.Length
                                Dim c As Char = characters(cIndex)
                                Select Case c
                                    Case "0"c
                                    Case "1"c
                                    Case "2"c
                                    Case "3"c
                                    Case "4"c
                                    Case "5"c
                                    Case "6"c
                                    Case "7"c
                                    Case "8"c
                                    Case "9"c
                                    Case "."c

                                    Case Else
                                        s = s.Replace(c, String.Empty)
                                End Select
                                cIndex = cIndex + 1
                            End While
                        End If
                        DGV_DisplayExt.Rows(i).Cells.Item(4).Value = s
                    End If
                    If Not DGV_DisplayExt.Rows(i).Cells.Item(5).Value Is Nothing Then

                        ' The same digit filter runs on column 5 and also drops any '-', so '₹
                        ' 50.00' becomes '50.00'.
                        Dim s As String = DGV_DisplayExt.Rows(i).Cells.Item(5).Value
                        If Not s = Nothing Then
                            Dim characters As String = s
                            Dim cIndex As Integer = 0
                            While cIndex < characters.Length
                                Dim c As Char = characters(cIndex)
                                Select Case c
                                    Case "0"c
                                    Case "1"c
                                    Case "2"c
                                    Case "3"c
                                    Case "4"c
                                    Case "5"c
                                    Case "6"c
                                    Case "7"c
                                    Case "8"c
                                    Case "9"c
                                    Case "."c

                                    Case Else
                                        s = s.Replace(c, String.Empty)
                                End Select
                                cIndex = cIndex + 1
                            End While
                        End If
                        DGV_DisplayExt.Rows(i).Cells.Item(5).Value = s
                    End If
                Next
            Catch ex As Exception

            End Try
            ' This alignment only affects the grid display; the sheet's alignment is set
            ' separately after pasting.
            Me.DGV_DisplayExt.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            Me.DGV_DisplayExt.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            ' With no rows at all, a sheet reading No Records Found is added instead and the
            ' method returns at once. The test_Db.XML deletion and the closing AutoFilter calls
            ' are therefore skipped.
            If DGV_DisplayExt.RowCount = 0 Then
                Call EndProgressBar()

                Dim oWsheet As Object
                ' Worksheets.Add with only the After argument places the new sheet right after the
                ' active one, and the new sheet becomes active, which is why the lines that follow
                ' address ActiveSheet.
                oWsheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name), Type.Missing, Type.Missing)
                Dim strfName = GFName
                Try
                    SheetFileName = ListOfSheetNames(strfName)
                    ' Excel refuses a sheet name that duplicates another sheet or is longer than
                    ' 31 characters; that failure is ignored and the sheet keeps its default name.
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
            Dim WorkBook1 As Object
            Dim WorkSheet1 As Object

            ' The new sheet is inserted after the current one and becomes ActiveSheet, which every
            ' later step relies on; it is renamed from GFName in the same way as in the empty
            ' case.
            WorkBook1 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name), Type.Missing, Type.Missing)

            Dim statName = GFName
            Try
                SheetFileName = ListOfSheetNames(statName)
                Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
            Catch ex As Exception

            End Try
            Try
                Call Delimiters()
            Catch ex As Exception

            End Try

            For k1 As Integer = 0 To (DGV_DisplayExt.Columns.Count - 1)
                ' Row 1 takes the grid's column header texts in order, so sheet columns A to H
                ' line up with grid columns 0 to 7.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, k1 + 1) = DGV_DisplayExt.Columns(k1).HeaderText.ToString
            Next
            Dim xlSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            WorkSheet1 = xlSheet
            WorkSheet1.Range("A1", misValue).EntireRow.Font.Bold = True
            ' The data goes through the clipboard. With headers excluded, the grid's clipboard
            ' content is tab-separated text, one line per row, which Paste at A2 spreads across
            ' columns A to H. This replaces whatever the user had on the clipboard.
            DGV_DisplayExt.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            DGV_DisplayExt.SelectAll()
            Dim Str As String = TryCast(DGV_DisplayExt.GetClipboardContent.GetData(DataFormats.UnicodeText), String)
            Clipboard.SetText(Str, TextDataFormat.UnicodeText)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
            Globals.ThisAddIn.Application.ActiveSheet.Paste()
            WorkSheet1 = Nothing
            releaseObject1(xlSheet)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            ' Selecting row 2 before setting FreezePanes fixes the split below row 1, so the
            ' header stays in view while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            With Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow
                .VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            End With
            With Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow
                .HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            End With
            With Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font
                .bold = True
            End With
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            ' Columns wider than 80 after AutoFit are capped at 80 and set to wrap, so long ledger
            ' names make rows taller instead of widening the sheet.
            For i As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select
            Next
            ' These settings come after the earlier ones and win: column A, set to left above,
            ' ends up right-aligned. D, E and F are right-aligned and G and H left-aligned. Cells
            ' here belongs to the application and refers to the active sheet.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 7).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.Cells(1, 8).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.Cells(1, 1).Select()
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select()
                ' The Comma number style is applied to E and F while F still holds the second
                ' amount column; F is deleted shortly after.
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try

            Try

                ' UsedRange starts at A1 on this new sheet, so its row count is the last data row.
                ' With a header and 300 entries it is 301, and rows 2:301 are selected.
                Dim RowCount As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & RowCount & "").Select()
                If Chk_Parent.Checked Or Chk_PrimaryGroup.Checked Then
                    ' Field 5 is column E, which holds the negative amounts. Filtering on '='
                    ' shows only rows where E is blank. Deleting the selected entire rows while
                    ' the filter is on removes only the visible ones, so entries with no value in
                    ' E are removed. The range reaches H only when the group columns were filled.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$H$" & RowCount & "").AutoFilter(Field:=5, Criteria1:="=")
                Else
                    Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$F$" & RowCount & "").AutoFilter(Field:=5, Criteria1:="=")
                End If

                Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlUp)
                Try
                    Dim RowCount1 As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                    If Chk_Parent.Checked Or Chk_PrimaryGroup.Checked Then
                        ' RowCount1 is read again because the first delete shortened the used
                        ' range. This pass shows rows whose E is above 5000 and deletes them the
                        ' same way, so 4,800 stays and 12,000 goes. If it fails, the error is
                        ' ignored and the first pass still stands.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$H$" & RowCount1 & "").AutoFilter(Field:=5, Criteria1:=">5000", Operator:=Excel.XlAutoFilterOperator.xlAnd)
                    Else
                        Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$F$" & RowCount1 & "").AutoFilter(Field:=5, Criteria1:=">5000", Operator:=Excel.XlAutoFilterOperator.xlAnd)
                    End If
                    Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlUp)
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' ShowAllData clears the criteria so every remaining row is visible. Column F, the
                ' other amount column, is then deleted, and E is relabelled Amount.
                Globals.ThisAddIn.Application.ActiveSheet.ShowAllData()
                Globals.ThisAddIn.Application.ActiveSheet.Columns("F:F").Delete()
                Globals.ThisAddIn.Application.ActiveSheet.Range("E1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Amount"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Catch ex As Exception

            End Try

            Try
                ' After F was deleted, the parent column sits in F and the primary group in G.
                ' Deleting G before F keeps those letters valid: removing F first would shift the
                ' primary group into F and make the G delete hit an empty column. When neither box
                ' was ticked, both empty columns are removed.
                If Chk_PrimaryGroup.Checked = False Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("G:G").Delete()
                End If
            Catch ex As Exception

            End Try
            Try
                If Chk_Parent.Checked = False Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("F:F").Delete()
                End If
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Call EndProgressBar()

            Try
                ' The fallback file from the parse step is removed whether or not it was used in
                ' this run; the file is checked for first, and delete errors are ignored.
                If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") = True Then
                    System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try

            FreezeHeaderRow()
            Try
                ' EmpCol and HormoniseColName share one Try, so if EmpCol throws, HormoniseColName
                ' is skipped.
                Call EmpCol()
                Call HormoniseColName()
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' Range.AutoFilter with no arguments toggles the filter arrows on the sheet, so its
            ' effect depends on whether a filter is already on. On a successful run, both this
            ' call and the one after the outer Try execute.
            Globals.ThisAddIn.Application.Selection.AutoFilter()
        Catch ex As Exception

        End Try

        ' These last steps run after the outer Try completes or after its swallowed error, so the
        ' progress display is ended even when a step above failed; the two early Exit Sub paths
        ' skip them.
        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        Globals.ThisAddIn.Application.Selection.AutoFilter()
        Call EndProgressBar()
    End Sub

End Class
