' Builds an Excel worksheet of vouchers for each selected ledger name, leaving out every voucher
' in which any entry's ledger name contains "cash". For each name it escapes the text, builds an
' XML export request, gets the reply from GlobalVariable1.Response_TallyRequest, repairs and
' cleans the reply, then parses each VOUCHER into rows of DGV_CashDetails. A voucher's rows are
' removed again if any of its entries names a cash ledger. After all names are processed, the
' amount cells are reduced to digits and dots, and the grid is copied through the clipboard into a
' new sheet that is then formatted. The method relies on shared state: the fields Ledger,
' RequestXML and SheetFileName, the grid itself, and the temporary test_Db.XML file under
' pfFolderPath.
#Region "References"
Imports System
Imports System.Collections.Concurrent
Imports System.Collections.ObjectModel
Imports System.Data
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports System.Data.SqlClient
Imports System.IO
Imports System.Linq
Imports System.Management
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.Math
Imports System.Windows.Forms
Imports System.Xml
Imports System.Xml.XPath
Imports System.Xml.Serialization
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Windows.Forms.DataVisualization.Charting
Imports WINCER_PF.GlobalVariable
Imports WINCER_Tab
Imports Newtonsoft.Json
Imports Microsoft.VisualBasic.ApplicationServices
Imports iTextSharp.text
Imports iTextSharp.text.html
Imports iTextSharp.text.pdf
Imports Microsoft.Office.Core
Imports System.Text.RegularExpressions.Regex
#End Region
Partial Public Class Frm_Audit_CashBankTrans
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Produces its result as a side effect on the active Excel workbook. It reads the names from
    ''' Ary_CrCapitalAcct4Ledegrs and the period bounds from gReMinVal and gReMaxVal. It adds
    ''' exactly one new worksheet, which holds either the voucher rows or the text "No Records
    ''' Found". The grid is emptied at the start, so rows from an earlier run never carry over.
    ''' </summary>
    Private Sub CreditsCapitalAccountWithoutCash()

        ' Screen updating and alerts stay off for the whole run. Both are set back to True only in
        ' the outer Catch near the end. The connection-error path restores ScreenUpdating alone.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        ' Rows.Clear is not allowed on a DataGridView while it is data-bound, so the binding is
        ' removed first. Every row added later is unbound, and its six columns come from the
        ' ColumnCount assignments inside the voucher loop.
        DGV_CashDetails.DataSource = Nothing
        DGV_CashDetails.Rows.Clear()

        Try

            ' The progress bar started here is closed through EndProgressBar on every exit path:
            ' after each fetch, on connection failure, when the result is empty, and at the end.
            Call StartProgressBar1()
            Dim Response As String = Nothing
            ' RequestXML is a field, not a local. It stays Nothing for a name if neither radio
            ' button is checked, because only those two branches assign it.
            RequestXML = Nothing

            ' Ledger is a class field and is rewritten here for each selected name. From this
            ' point it holds the escaped form, so the progress message below shows, for example,
            ' "&amp;" where the name had "&".
            For Each Item As Object In Ary_CrCapitalAcct4Ledegrs
                Ledger = Item.ToString

                ' The name goes into the text of a CHILDOF element, so XML-special and accented
                ' characters are rewritten first. Each check below runs in turn, so every listed
                ' character found is rewritten, and "&" is checked before everything else.
                If Ledger.Contains("&") Then
                    Try
                        Ledger = Ledger.Replace("&", "&amp;")
                    Catch ex As Exception
                    End Try
                End If
                ' Unlike the other rewrites, "<" is replaced without a Contains check.
                ' String.Replace returns the same text when nothing matches, so both styles give
                ' the same result. The ">" character and the apostrophe are left as they are.
                Ledger = Ledger.Replace("<", "&lt;")
                If Ledger.Contains(Chr(34)) Then
                    Try
                        ' Double quotes are deleted rather than escaped because the request places
                        ' the name between literal quote marks inside CHILDOF. A quote inside the
                        ' name would end that quoted value early. For example, the name A "B" C is
                        ' sent as A B C.
                        Ledger = Ledger.Replace(Chr(34), "")
                    Catch ex As Exception
                    End Try
                End If
                If Ledger.Contains("Â") Then
                    ' Each accented letter becomes its numeric character reference, for example
                    ' "Â" becomes "&#194;". The response handling below looks for these same
                    ' references.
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

                    ' Both radio buttons produce the same request text. The period runs from
                    ' "01/04/" followed by gReMinVal to "31/03/" followed by gReMaxVal, and each
                    ' date value is wrapped in quote marks. The FETCH list asks for more fields
                    ' than are read below. Parsing uses only DATE, VOUCHERTYPENAME, VOUCHERNUMBER,
                    ' and LEDGERNAME and AMOUNT inside the entry lists.
                    If Rb_TallyGateway.Checked Then
                        RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>Vouchers of Party</ID></HEADER><BODY><DESC><STATICVARIABLES><EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=""Date"">""01/04/" & gReMinVal & """</SVFROMDATE><SVTODATE TYPE=""Date"">""31/03/" & gReMaxVal & """</SVTODATE></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No""><TYPE>VOUCHERS:LEDGER</TYPE><CHILDOF>""" & Ledger & """</CHILDOF><FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                    ElseIf Rb_Custom.Checked Then
                        RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>Vouchers of Party</ID></HEADER><BODY><DESC><STATICVARIABLES><EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=""Date"">""01/04/" & gReMinVal & """</SVFROMDATE><SVTODATE TYPE=""Date"">""31/03/" & gReMaxVal & """</SVTODATE></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No""><TYPE>VOUCHERS:LEDGER</TYPE><CHILDOF>""" & Ledger & """</CHILDOF><FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                    End If

                    Response = Nothing
                    ' Response_TallyRequest takes no arguments. The only request state set in this
                    ' method is the RequestXML field assigned just above. Any exception thrown
                    ' from this call or from building the request is handled by the Catch below,
                    ' which ends the whole run.
                    Response = GlobalVariable1.Response_TallyRequest()

                    Try
                        ' Only the first reference matched in this ElseIf order is used. Every "?"
                        ' and every Unicode replacement character anywhere in the reply then
                        ' becomes that one letter. For example, a name escaped to contain "&#244;"
                        ' turns each "?" and each replacement character in the whole reply into
                        ' "ô". When the name has none of these references, the Else branch deletes
                        ' every "?" in the reply and leaves replacement characters as they are.
                        If Ledger.Contains("&#194;") Then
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
                            ' This Replace is not wrapped in its own Try. If Response is Nothing
                            ' it throws, and the surrounding Catch ignores the exception, so an
                            ' empty reply still reaches the check further below.
                            Response = Response.Replace("?", "")
                        End If
                    Catch ex As Exception
                    End Try

                    Try
                        Call HttpReplace()
                    Catch ex As Exception
                    End Try

                Catch ex As Exception
                    Call EndProgressBar()
                    MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try
                ' HttpReplace runs a second time here, outside the connection Try. Errors from it
                ' are ignored in both places.
                Try
                    Call HttpReplace()
                Catch ex As Exception
                End Try

                Call EndProgressBar()

                WINCER_PF.processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")

                ' In VB, a string compared with = Nothing is also true when the string is empty.
                ' So an empty response skips this ledger as well, and the next one is fetched.
                If Response = Nothing Then
                    Call EndProgressBar()
                    Continue For
                End If

                Try
                    Dim input As String = Response
                    ' Encoded line breaks and quote entities are removed before parsing. For
                    ' example, "Line1&#13;&#10;Line2" becomes "Line1Line2". The CR LF pair is
                    ' listed first so that it is removed as a single match.
                    Dim pattern As String = "&#13;&#10;|&#10;|&#13;|&quot;"
                    Dim replacement As String = ""
                    Dim rgx As New Regex(pattern, RegexOptions.Compiled)
                    Dim result As String = rgx.Replace(input, replacement)
                    Response = result
                Catch ex As Exception
                End Try
                Try
                    ' Character code 5 is a control character that XML 1.0 does not allow in
                    ' documents, so it is turned into a space before loading. Without this,
                    ' XmlDocument.Load would reject the reply and fall back to the file path.
                    Response = Response.Replace(Chr(5), " ")
                Catch ex As Exception
                End Try

                Try
                    Dim xml As New XmlDocument()

                    Try
                        ' When the cleaned text cannot be parsed, it is passed to GetNewXMLFile
                        ' and the document is read from test_Db.XML instead. If that load also
                        ' fails, the outer Catch at the end of this ledger's block swallows the
                        ' error, and the name contributes no rows. The file is deleted after a
                        ' successful export.
                        xml.Load(New StringReader(Response))
                    Catch ex As Exception
                        Call GetNewXMLFile(Response)
                        xml.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                    End Try
                    ' The absolute path selects every VOUCHER under the collection. When there are
                    ' none, the loop below does not run and this name adds nothing to the grid.
                    Dim node As XmlNodeList = xml.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")

                    For Each rowdetails As XmlNode In node

                        ' flag counts the grid rows added for this voucher, and billwisearray
                        ' gathers the lower-cased ledger names of all its entries. Both are reset
                        ' for every voucher and are read together by the cash check at the end of
                        ' the loop.
                        Dim flag As Integer = 0
                        Dim billwisearray As New ArrayList
                        Dim dat As String = ""
                        Dim vchtype As String = ""
                        Dim vchnumber As String = ""
                        Dim refdate As String = Nothing
                        ' A missing node makes SelectSingleNode return Nothing, and reading its
                        ' InnerText throws. That leaves the field being read and every later field
                        ' as "". For example, a voucher without VOUCHERTYPENAME gets an empty type
                        ' and an empty number, even when VOUCHERNUMBER is present.
                        Try
                            dat = rowdetails.SelectSingleNode("DATE").InnerText
                            vchtype = rowdetails.SelectSingleNode("VOUCHERTYPENAME").InnerText
                            vchnumber = rowdetails.SelectSingleNode("VOUCHERNUMBER").InnerText
                        Catch ex As Exception
                        End Try

                        Try
                            ' DATE is read as eight characters in the order YYYYMMDD. Characters
                            ' 6–7 give the day, 4–5 the month and 0–3 the year. The CDate value is
                            ' overwritten at once, so the stored text is always the day, then
                            ' getMonthName of the two-digit month, then the year, separated by
                            ' spaces. If DATE is shorter than eight characters, the Catch's own
                            ' Substring throws, and the outer Catch drops the rest of this
                            ' ledger's vouchers.
                            If dat IsNot Nothing AndAlso dat <> "" Then
                                refdate = CDate(dat.Substring(6, 2) & "/" & dat.Substring(4, 2) & "/" & dat.Substring(0, 4))

                                refdate = dat.Substring(6, 2) & " " & getMonthName((dat.Substring(4, 2))) & " " & dat.Substring(0, 4)
                            End If
                        Catch ex As Exception
                            refdate = dat.Substring(6, 2) & " " & getMonthName((dat.Substring(4, 2))) & " " & dat.Substring(0, 4)
                        End Try

                        Try
                            DGV_CashDetails.Refresh()
                            ' Setting ColumnCount to 6 before each row add makes sure cells 0 to 5
                            ' exist. The grid starts with no columns after its binding was removed
                            ' at the start.
                            Me.DGV_CashDetails.ColumnCount = 6
                        Catch ex As Exception
                        End Try

                        ' Every voucher gets one row before its entries are read, holding date,
                        ' type and number in cells 0, 2 and 3. The first entry found, in any of
                        ' the three lists, fills cells 1, 4 and 5 of this same row.
                        Me.DGV_CashDetails.Rows.Add()
                        flag = flag + 1
                        DGV_CashDetails.Rows(Me.DGV_CashDetails.RowCount - 1).Cells(0).Value = refdate
                        DGV_CashDetails.Rows(Me.DGV_CashDetails.RowCount - 1).Cells(2).Value = vchtype
                        DGV_CashDetails.Rows(Me.DGV_CashDetails.RowCount - 1).Cells(3).Value = vchnumber

                        ' p counts entries across all three entry lists of one voucher and is
                        ' never reset between them. So only the very first entry overall reuses
                        ' the row added above, and every later entry, whichever list it comes
                        ' from, adds its own row.
                        Dim nnode As XmlNodeList = rowdetails.SelectNodes("LEDGERENTRIES.LIST")

                        Dim p As Integer = 0
                        For Each row As XmlNode In nnode
                            If p = 0 Then

                                Dim name As String = ""
                                Dim amount As String = ""

                                Try
                                    ' If LEDGERNAME is missing, the name stays "", nothing is
                                    ' added to billwisearray, and AMOUNT is not read. The empty
                                    ' amount then goes to cell 5 as "".
                                    name = row.SelectSingleNode("LEDGERNAME").InnerText
                                    billwisearray.Add(LCase(name))
                                    amount = row.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try

                                DGV_CashDetails.Rows(Me.DGV_CashDetails.RowCount - 1).Cells(1).Value = name

                                ' The sign chooses the column. Text containing "-" goes to cell 4
                                ' with the minus removed, and anything else goes to cell 5
                                ' unchanged. For example, "-1500.00" is stored as "1500.00" in
                                ' cell 4, and "1500.00" goes to cell 5.
                                If amount.Contains("-") Then
                                    ' For text with "=", only the part after the first "=" is
                                    ' kept, and the rupee-sign prefix is removed. For example, "x
                                    ' = -₹ 250.00" leaves " 250.00" in cell 4. Any spaces or other
                                    ' characters that remain are stripped later by the digit
                                    ' filter after the loop.
                                    If amount.Contains("=") Then
                                        Dim str As String() = amount.Split("=")
                                        DGV_CashDetails.Rows(Me.DGV_CashDetails.RowCount - 1).Cells(4).Value = str(1).Replace("-₹ ", "")
                                    Else
                                        DGV_CashDetails.Rows(Me.DGV_CashDetails.RowCount - 1).Cells(4).Value = amount.Replace("-", "")
                                    End If
                                Else
                                    If amount.Contains("=") Then
                                        Dim str As String() = amount.Split("=")
                                        DGV_CashDetails.Rows(Me.DGV_CashDetails.RowCount - 1).Cells(5).Value = str(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_CashDetails.Rows(Me.DGV_CashDetails.RowCount - 1).Cells(5).Value = amount
                                    End If
                                End If
                            Else

                                Try
                                    DGV_CashDetails.Refresh()
                                    Me.DGV_CashDetails.ColumnCount = 6
                                Catch ex As Exception
                                End Try

                                Me.DGV_CashDetails.Rows.Add()
                                flag = flag + 1
                                DGV_CashDetails.Rows(Me.DGV_CashDetails.RowCount - 1).Cells(0).Value = refdate
                                DGV_CashDetails.Rows(Me.DGV_CashDetails.RowCount - 1).Cells(2).Value = vchtype
                                DGV_CashDetails.Rows(Me.DGV_CashDetails.RowCount - 1).Cells(3).Value = vchnumber

                                Dim name111 As String = ""
                                Dim amount As String = ""

                                Try
                                    name111 = row.SelectSingleNode("LEDGERNAME").InnerText
                                    billwisearray.Add(LCase(name111))
                                    amount = row.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try

                                DGV_CashDetails.Rows(Me.DGV_CashDetails.RowCount - 1).Cells(1).Value = name111

                                If amount.Contains("-") Then
                                    If amount.Contains("=") Then
                                        Dim str As String() = amount.Split("=")
                                        DGV_CashDetails.Rows(Me.DGV_CashDetails.RowCount - 1).Cells(4).Value = str(1).Replace("-₹ ", "")
                                    Else
                                        DGV_CashDetails.Rows(Me.DGV_CashDetails.RowCount - 1).Cells(4).Value = amount.Replace("-", "")
                                    End If
                                Else
                                    If amount.Contains("=") Then
                                        Dim str As String() = amount.Split("=")
                                        DGV_CashDetails.Rows(Me.DGV_CashDetails.RowCount - 1).Cells(5).Value = str(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_CashDetails.Rows(Me.DGV_CashDetails.RowCount - 1).Cells(5).Value = amount
                                    End If
                                End If
                            End If
                            p = p + 1
                        Next

                        Try
                            ' Entries under ALLLEDGERENTRIES.LIST follow the same rules. Because p
                            ' carries over from the previous list, each of them adds a new row
                            ' whenever the voucher already had any LEDGERENTRIES.LIST entry.
                            Dim nnnode As XmlNodeList = rowdetails.SelectNodes("ALLLEDGERENTRIES.LIST")

                            For Each row As XmlNode In nnnode

                                If p = 0 Then

                                    Dim name112 As String = ""
                                    Dim amount As String = ""

                                    Try
                                        name112 = row.SelectSingleNode("LEDGERNAME").InnerText
                                        billwisearray.Add(LCase(name112))
                                        amount = row.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try

                                    DGV_CashDetails.Rows(Me.DGV_CashDetails.RowCount - 1).Cells(1).Value = name112

                                    If amount.Contains("-") Then
                                        If amount.Contains("=") Then
                                            Dim str As String() = amount.Split("=")
                                            DGV_CashDetails.Rows(Me.DGV_CashDetails.RowCount - 1).Cells(4).Value = str(1).Replace("-₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows(Me.DGV_CashDetails.RowCount - 1).Cells(4).Value = amount.Replace("-", "")
                                        End If
                                    Else
                                        If amount.Contains("=") Then
                                            Dim str As String() = amount.Split("=")
                                            DGV_CashDetails.Rows(Me.DGV_CashDetails.RowCount - 1).Cells(5).Value = str(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows(Me.DGV_CashDetails.RowCount - 1).Cells(5).Value = amount
                                        End If
                                    End If
                                Else

                                    Try
                                        DGV_CashDetails.Refresh()
                                        Me.DGV_CashDetails.ColumnCount = 6
                                    Catch ex As Exception
                                    End Try

                                    Me.DGV_CashDetails.Rows.Add()
                                    flag = flag + 1
                                    DGV_CashDetails.Rows(Me.DGV_CashDetails.RowCount - 1).Cells(0).Value = refdate
                                    DGV_CashDetails.Rows(Me.DGV_CashDetails.RowCount - 1).Cells(2).Value = vchtype
                                    DGV_CashDetails.Rows(Me.DGV_CashDetails.RowCount - 1).Cells(3).Value = vchnumber

                                    Dim name121 As String = ""
                                    Dim amount As String = ""

                                    Try
                                        name121 = row.SelectSingleNode("LEDGERNAME").InnerText
                                        billwisearray.Add(LCase(name121))
                                        amount = row.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try

                                    DGV_CashDetails.Rows(Me.DGV_CashDetails.RowCount - 1).Cells(1).Value = name121

                                    If amount.Contains("-") Then
                                        If amount.Contains("=") Then
                                            Dim str As String() = amount.Split("=")
                                            DGV_CashDetails.Rows(Me.DGV_CashDetails.RowCount - 1).Cells(4).Value = str(1).Replace("-₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows(Me.DGV_CashDetails.RowCount - 1).Cells(4).Value = amount.Replace("-", "")
                                        End If
                                    Else
                                        If amount.Contains("=") Then
                                            Dim str As String() = amount.Split("=")
                                            DGV_CashDetails.Rows(Me.DGV_CashDetails.RowCount - 1).Cells(5).Value = str(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows(Me.DGV_CashDetails.RowCount - 1).Cells(5).Value = amount
                                        End If
                                    End If
                                End If
                                p = p + 1
                            Next
                        Catch ex As Exception

                        End Try

                        Try
                            ' Ledger allocations nested under inventory entries are read last,
                            ' with the same row and sign rules. Their names also feed the cash
                            ' check below.
                            Dim nnnode As XmlNodeList = rowdetails.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")

                            For Each row As XmlNode In nnnode

                                If p = 0 Then

                                    Dim name As String = ""
                                    Dim amount As String = ""

                                    Try
                                        name = row.SelectSingleNode("LEDGERNAME").InnerText
                                        billwisearray.Add(LCase(name))
                                        amount = row.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try

                                    DGV_CashDetails.Rows(Me.DGV_CashDetails.RowCount - 1).Cells(1).Value = name

                                    If amount.Contains("-") Then
                                        If amount.Contains("=") Then
                                            Dim str As String() = amount.Split("=")
                                            DGV_CashDetails.Rows(Me.DGV_CashDetails.RowCount - 1).Cells(4).Value = str(1).Replace("-₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows(Me.DGV_CashDetails.RowCount - 1).Cells(4).Value = amount.Replace("-", "")
                                        End If
                                    Else
                                        If amount.Contains("=") Then
                                            Dim str As String() = amount.Split("=")
                                            DGV_CashDetails.Rows(Me.DGV_CashDetails.RowCount - 1).Cells(5).Value = str(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows(Me.DGV_CashDetails.RowCount - 1).Cells(5).Value = amount
                                        End If
                                    End If
                                Else

                                    Try
                                        DGV_CashDetails.Refresh()
                                        Me.DGV_CashDetails.ColumnCount = 6
                                    Catch ex As Exception
                                    End Try

                                    Me.DGV_CashDetails.Rows.Add()
                                    flag = flag + 1
                                    DGV_CashDetails.Rows(Me.DGV_CashDetails.RowCount - 1).Cells(0).Value = refdate
                                    DGV_CashDetails.Rows(Me.DGV_CashDetails.RowCount - 1).Cells(2).Value = vchtype
                                    DGV_CashDetails.Rows(Me.DGV_CashDetails.RowCount - 1).Cells(3).Value = vchnumber

                                    Dim name331 As String = ""
                                    Dim amount As String = ""

                                    Try
                                        name331 = row.SelectSingleNode("LEDGERNAME").InnerText
                                        billwisearray.Add(LCase(name331))
                                        amount = row.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try

                                    DGV_CashDetails.Rows(Me.DGV_CashDetails.RowCount - 1).Cells(1).Value = name331

                                    If amount.Contains("-") Then
                                        If amount.Contains("=") Then
                                            Dim str As String() = amount.Split("=")
                                            DGV_CashDetails.Rows(Me.DGV_CashDetails.RowCount - 1).Cells(4).Value = str(1).Replace("-₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows(Me.DGV_CashDetails.RowCount - 1).Cells(4).Value = amount.Replace("-", "")
                                        End If
                                    Else
                                        If amount.Contains("=") Then
                                            Dim str As String() = amount.Split("=")
                                            DGV_CashDetails.Rows(Me.DGV_CashDetails.RowCount - 1).Cells(5).Value = str(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows(Me.DGV_CashDetails.RowCount - 1).Cells(5).Value = amount
                                        End If
                                    End If
                                End If
                                p = p + 1
                            Next
                        Catch ex As Exception

                        End Try

                        Try
                            ' The check is a substring test on lower-cased names, so "Cash",
                            ' "Petty Cash" and "cashbook" all match. A match removes every row of
                            ' the voucher. For example, a voucher with three entries where one
                            ' ledger is "Cash" has flag 3, and its three rows are removed.
                            Dim CashFound As Boolean = billwisearray.ToArray().Any(Function(x) x.ToString.Contains("cash"))
                            If CashFound Then
                                ' Removing from the end is correct because this voucher's rows are
                                ' the last ones added. Each Rows.Add above is paired with one flag
                                ' increment, so flag equals their count.
                                For r As Integer = 1 To flag
                                    DGV_CashDetails.Rows.RemoveAt(DGV_CashDetails.Rows.Count - 1)
                                Next
                            End If
                        Catch ex As Exception
                        End Try

                    Next
                Catch ex As Exception
                End Try
            Next

            Try
                ' The amount cells are cleaned once, after all names are processed. Cell 4 loses
                ' its minus signs, then both cells keep only digits and dots. For example,
                ' "-1,500.00 Dr" becomes "1500.00".
                For s As Integer = 0 To DGV_CashDetails.Rows.Count - 1

                    If Not DGV_CashDetails.Rows(s).Cells(4).Value Is Nothing Then

                        DGV_CashDetails.Rows(s).Cells(4).Value = DGV_CashDetails.Rows(s).Cells(4).Value.ToString.Replace("-", "")
                        Dim debitstr As String = DGV_CashDetails.Rows(s).Cells(4).Value
                        ' In VB, "" compares equal to Nothing, so an empty cell skips the filter
                        ' and is written back as "".
                        If debitstr <> Nothing Then
                            ' For Each walks the string as it was when the loop started, even
                            ' though debitstr is reassigned inside it. Each Replace removes all
                            ' copies of a character the first time it is seen, so later sightings
                            ' of that character change nothing.
                            For Each c As Char In debitstr
                                Select Case c
                                    Case "."c, "0"c To "9"c
                                    Case Else
                                        debitstr = debitstr.Replace(CStr(c), String.Empty)
                                End Select
                            Next
                        End If
                        DGV_CashDetails.Rows(s).Cells(4).Value = debitstr
                    End If
                    If Not DGV_CashDetails.Rows(s).Cells(5).Value Is Nothing Then

                        ' Cell 5 gets no separate minus removal. The filter deletes "-" anyway,
                        ' because it is neither a digit nor a dot.
                        Dim creditstr As String = DGV_CashDetails.Rows(s).Cells(5).Value
                        If creditstr <> Nothing Then
                            For Each c As Char In creditstr
                                Select Case c
                                    Case "."c, "0"c To "9"c
                                    Case Else
                                        creditstr = creditstr.Replace(CStr(c), String.Empty)
                                End Select
                            Next
                        End If
                        DGV_CashDetails.Rows(s).Cells(5).Value = creditstr
                    End If
                Next
            Catch ex As Exception
            End Try

            ' Right alignment here affects only the on-screen grid. The worksheet receives its own
            ' alignment further down.
            DGV_CashDetails.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_CashDetails.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            ' No rows remain when every voucher was removed or no reply could be parsed. A sheet
            ' is still added so that the user sees the outcome.
            If Me.DGV_CashDetails.RowCount = 0 Then
                Call EndProgressBar()

                Try
                    ' The second argument to Worksheets.Add is the sheet to insert after, so the
                    ' new sheet follows the active one. It also becomes the active sheet, which is
                    ' why every later ActiveSheet call refers to it.
                    Dim weksheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(,
                                Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                    Dim SheetName1 As String = GlobalVariable1.GFName
                    Try
                        ' The sheet is named "Vch_" followed by the ListOfSheetNames result for
                        ' GFName, and that result is kept in the SheetFileName field. If the
                        ' lookup or the rename throws, the sheet keeps Excel's default name.
                        SheetFileName = ListOfSheetNames(SheetName1)
                        Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
                    Catch ex As Exception
                    End Try

                    ' The range covers the full grid of a sheet, and the selection stays on it. As
                    ' a result, the bold font set two lines below applies to the whole sheet.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                Catch ex As Exception
                End Try

                ' This return skips the deletion of test_Db.XML and the EmpRow call at the end of
                ' the method.
                Exit Sub
            End If

            ' On the data path, the sheet is added and named the same way as in the empty case.
            Dim Collection As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(,
                                          Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

            Dim SheetName As String = GlobalVariable1.GFName

            Try
                SheetFileName = ListOfSheetNames(SheetName)
                Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
            Catch ex As Exception
            End Try
            Try
                ' Delimiters runs before anything is written to the new sheet. Any error from it
                ' is ignored.
                Call Delimiters()
            Catch ex As Exception
            End Try
            ' Row 1 takes the grid's header text for each of its six columns, in order A to F.
            For Col As Integer = 0 To Me.DGV_CashDetails.Columns.Count - 1

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, Col + 1) = Me.DGV_CashDetails.Columns(Col).HeaderText.ToString

            Next

            Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            With xlWorkSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True

                Dim copyRange1 As String
                ' The grid is copied as tab-separated Unicode text without headers and pasted at
                ' A3. That leaves row 2 empty between the headers and the data. Whatever the user
                ' had on the clipboard is replaced.
                DGV_CashDetails.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_CashDetails.SelectAll()
                copyRange1 = TryCast(DGV_CashDetails.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                System.Windows.Forms.Clipboard.SetText(copyRange1, TextDataFormat.UnicodeText)
                Globals.ThisAddIn.Application.ActiveSheet.Range("A3").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Paste
            End With

            ' Only the xlWorkSheet reference is handed to releaseObject1. The formatting below
            ' reaches the same sheet again through Application.ActiveSheet.
            releaseObject1(xlWorkSheet)

            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            ' Top and left alignment is the base for the used range. Row 1 is later centred and
            ' bolded, and columns A, D, E and F are later right-aligned.
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment =
                    Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment =
                    Excel.XlHAlign.xlHAlignLeft

            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment =
            Excel.XlHAlign.xlHAlignLeft

            ' With row 2 selected, FreezePanes keeps row 1 visible while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            Dim k As Object
            ' After autofit, any column wider than 80 is capped at 80 and wrapped. For example, a
            ' column fitted to 120 becomes 80 with wrapped text, while a column of 60 is left as
            ' it is.
            For k = 0 To _
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, k + 1).entirecolumn.select
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then     ' column width to wrap'
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, k + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, k + 1).Select
            Next
            Try

                ' Grid cells 0 to 5 land in columns A to F. Column A holds the date, D the voucher
                ' number, and E and F the two amount columns. Right-aligning A here overrides the
                ' left alignment set for it just above.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment =
                Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment =
                Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment =
                Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment =
                Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 1).select
            Catch ex As Exception
            End Try

            Try
                ' The built-in "Comma" number style is applied only to E and F, the columns filled
                ' from grid cells 4 and 5.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception
            End Try


            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            Call EndProgressBar()

            Try
                ' The file exists only if the fallback load path was used for some name. It is
                ' removed so that a later run does not read an old reply from it.
                If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try

            ' FreezeHeaderRow and HormoniseColName run after the export is complete. Only errors
            ' from HormoniseColName are caught here.
            Call FreezeHeaderRow()

            Try
                Call HormoniseColName()
            Catch ex As Exception
            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Select

        Catch ex As Exception
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try

        Try
            ' EmpRow runs after a completed export and after the outer Catch. It does not run
            ' after the early returns on connection failure or on an empty result.
            Call EmpRow()
        Catch ex As Exception
        End Try

    End Sub


End Class
