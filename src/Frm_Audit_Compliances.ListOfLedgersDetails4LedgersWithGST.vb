' For each ledger in Ary_LedgersUnderExpenseVouchers, requests its vouchers as XML from the
' accounting server and gathers, into DGV_LedVch_Summary, the vouchers whose party ledger name
' contains gst. The ledger name is escaped into a request stored in GlobalVariable1.RequestXML,
' and the response is fetched. It is cleaned of text the XML parser rejects and read into parallel
' lists that are joined by position into grid rows. After all ledgers, the grid is either reported
' as empty on a new Excel sheet or pasted there through the clipboard, then formatted, pruned,
' sorted and optionally given parent and primary group columns. Ledger, SelectedLedgerName,
' Validation and NoRecord_All are state outside this method that it overwrites or extends per
' ledger.
Imports System.Data.Odbc
Imports System.IO
Imports System.Xml
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.Excel
Imports System.Xml.Serialization
Imports System.Runtime.InteropServices.Marshal
Imports WINCER_PF
Imports System.Text.RegularExpressions

Partial Public Class Frm_Audit_Compliances
    Inherits System.Windows.Forms.Form

    Private Sub ListOfLedgersDetails4LedgersWithGST()
        ' Screen updating and alerts are switched off for the whole run. Screen updating is
        ' switched back on here only on the no-response exit, and DisplayAlerts is never switched
        ' back on in this method.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' Grid rows collect across every ledger and are what the end of the method writes out, so
        ' the grid starts empty. A RowCount of zero after the loop selects the No Records Found
        ' branch.
        DGV_LedVch_Summary.Rows.Clear()
        DGV_LedVch_Summary.DataSource = Nothing
        ' The progress bar started here is ended again for the first ledger before parsing. After
        ' that, a processThread message naming each ledger is shown instead.
        StartProgressBar1()

        Dim verifyResult As String = Nothing
        Dim stringXml As String = Nothing


        GlobalVariable1.RequestXML = Nothing
        ' Request, response text and parsed lists are rebuilt for each ledger, while grid rows
        ' accumulate across all of them. A ledger whose response is an empty envelope, or whose
        ' parsing fails, adds no rows, and the loop moves on to the next one.
        For Each eachLedger As Object In Ary_LedgersUnderExpenseVouchers
            ' Ledger is taken again from the raw item on each pass, so escaping applied to the
            ' previous ledger does not carry over.
            Ledger = eachLedger.ToString
            ' The name is placed as element text inside the request, so characters that would
            ' break the XML are rewritten first, and accented letters are sent as numeric
            ' references. Each check below runs in turn, so every listed character found is
            ' rewritten. Double quotes are removed, not escaped.
            If Ledger.Contains("&") Then
                Try
                    Ledger = Ledger.Replace("&", "&amp;")
                Catch ex As Exception

                End Try
            End If
            ' Angle brackets are escaped after the ampersand step, so the & that &lt; and &gt;
            ' introduce is not turned into &amp; again. Example: A&B<C> becomes A&amp;B&lt;C&gt;.
            Ledger = Ledger.Replace("<", "&lt;").Replace(">", "&gt;")
            If Ledger.Contains("""") Then
                Try
                    Ledger = Ledger.Replace("""", "")
                Catch ex As Exception

                End Try
            End If
            ' The accented-letter steps also come after ampersand escaping. The numeric references
            ' they insert begin with &, and an earlier ampersand step would have rewritten them to
            ' &amp;#... forms.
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
            ' SelectedLedgerName receives the escaped form. eachLedger still holds the name as
            ' read from the list, and that raw name is what goes into the grid.
            SelectedLedgerName = Ledger


            Try
                ' Both options build the same request. If neither option is checked, RequestXML
                ' keeps the previous ledger's request, or Nothing for the first ledger. The period
                ' runs from 1 April of gReMinVal to 31 March of gReMaxVal.
                If Rb_TallyGateway.Checked = True Then
                    GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Ledger Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><LEDGERNAME>" & Ledger & "</LEDGERNAME></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Ledger Vouchers"" ISMODIFY=""Yes""><ADD> SET:ExplodeVNum :""Yes""</ADD><ADD> SET: ExplodeFlag :""No""</ADD><ADD> SET: SVFROMDATE :""01/04/" & GlobalVariable1.gReMinVal & """</ADD><ADD> SET: SVTODATE :""31/03/" & GlobalVariable1.gReMaxVal & """</ADD><ADD> SET:ExplodeNarrFlag :""No""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                ElseIf Rb_Custom.Checked = True Then
                    GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Ledger Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><LEDGERNAME>" & Ledger & "</LEDGERNAME></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Ledger Vouchers"" ISMODIFY=""Yes""><ADD> SET:ExplodeVNum :""Yes""</ADD><ADD> SET: ExplodeFlag :""No""</ADD><ADD> SET: SVFROMDATE :""01/04/" & GlobalVariable1.gReMinVal & """</ADD><ADD> SET: SVTODATE :""31/03/" & GlobalVariable1.gReMaxVal & """</ADD><ADD> SET:ExplodeNarrFlag :""No""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                End If
                stringXml = Nothing
                ' Response_TallyRequest is called with no argument, so it must run after
                ' RequestXML is set above. An exception from it, or a Nothing result reaching the
                ' Replace calls, lands in the catch further down.
                stringXml = GlobalVariable1.Response_TallyRequest()
                ' Each branch rewrites every '?' and every Unicode replacement character anywhere
                ' in the response, not only inside the name, to one letter. The first escaped
                ' letter found in this chain's order decides which letter. Example: for Rôle the
                ' request held R&#244;le, so each '?' becomes ô. A name with two different
                ' accented letters is handled only for the first in chain order.
                If Ledger.Contains("&#194;") Then
                    Try
                        stringXml = stringXml.Replace("?", "Â")
                    Catch ex As Exception
                    End Try
                    Try
                        stringXml = stringXml.Replace("�", "Â")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#264;") Then
                    Try
                        stringXml = stringXml.Replace("?", "Ĉ")
                    Catch ex As Exception
                    End Try
                    Try
                        stringXml = stringXml.Replace("�", "Ĉ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#202;") Then
                    Try
                        stringXml = stringXml.Replace("?", "Ê")
                    Catch ex As Exception
                    End Try
                    Try
                        stringXml = stringXml.Replace("�", "Ê")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#284;") Then
                    Try
                        stringXml = stringXml.Replace("?", "Ĝ")
                    Catch ex As Exception
                    End Try
                    Try
                        stringXml = stringXml.Replace("�", "Ĝ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#292;") Then
                    Try
                        stringXml = stringXml.Replace("?", "Ĥ")
                    Catch ex As Exception
                    End Try
                    Try
                        stringXml = stringXml.Replace("�", "Ĥ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#206;") Then
                    Try
                        stringXml = stringXml.Replace("?", "Î")
                    Catch ex As Exception
                    End Try
                    Try
                        stringXml = stringXml.Replace("�", "Î")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#308;") Then
                    Try
                        stringXml = stringXml.Replace("?", "Ĵ")
                    Catch ex As Exception
                    End Try
                    Try
                        stringXml = stringXml.Replace("�", "Ĵ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#212;") Then
                    Try
                        stringXml = stringXml.Replace("?", "Ô")
                    Catch ex As Exception
                    End Try
                    Try
                        stringXml = stringXml.Replace("�", "Ô")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#348;") Then
                    Try
                        stringXml = stringXml.Replace("?", "Ŝ")
                    Catch ex As Exception
                    End Try
                    Try
                        stringXml = stringXml.Replace("�", "Ŝ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#219;") Then
                    Try
                        stringXml = stringXml.Replace("?", "Û")
                    Catch ex As Exception
                    End Try
                    Try
                        stringXml = stringXml.Replace("�", "Û")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#372;") Then
                    Try
                        stringXml = stringXml.Replace("?", "Ŵ")
                    Catch ex As Exception
                    End Try
                    Try
                        stringXml = stringXml.Replace("�", "Ŵ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#374;") Then
                    Try
                        stringXml = stringXml.Replace("?", "Ŷ")
                    Catch ex As Exception
                    End Try
                    Try
                        stringXml = stringXml.Replace("�", "Ŷ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#7824;") Then
                    Try
                        stringXml = stringXml.Replace("?", "Ẑ")
                    Catch ex As Exception
                    End Try
                    Try
                        stringXml = stringXml.Replace("�", "Ẑ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#226;") Then
                    Try
                        stringXml = stringXml.Replace("?", "â")
                    Catch ex As Exception
                    End Try
                    Try
                        stringXml = stringXml.Replace("�", "â")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#265;") Then
                    Try
                        stringXml = stringXml.Replace("?", "ĉ")
                    Catch ex As Exception
                    End Try
                    Try
                        stringXml = stringXml.Replace("�", "ĉ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#234;") Then
                    Try
                        stringXml = stringXml.Replace("?", "ê")
                    Catch ex As Exception
                    End Try
                    Try
                        stringXml = stringXml.Replace("�", "ê")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#285;") Then
                    Try
                        stringXml = stringXml.Replace("?", "ĝ")
                    Catch ex As Exception
                    End Try
                    Try
                        stringXml = stringXml.Replace("�", "ĝ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#293;") Then
                    Try
                        stringXml = stringXml.Replace("?", "ĥ")
                    Catch ex As Exception
                    End Try
                    Try
                        stringXml = stringXml.Replace("�", "ĥ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#238;") Then
                    Try
                        stringXml = stringXml.Replace("?", "î")
                    Catch ex As Exception
                    End Try
                    Try
                        stringXml = stringXml.Replace("�", "î")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#309;") Then
                    Try
                        stringXml = stringXml.Replace("?", "ĵ")
                    Catch ex As Exception
                    End Try
                    Try
                        stringXml = stringXml.Replace("�", "ĵ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#244;") Then
                    Try
                        stringXml = stringXml.Replace("?", "ô")
                    Catch ex As Exception
                    End Try
                    Try
                        stringXml = stringXml.Replace("�", "ô")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#349;") Then
                    Try
                        stringXml = stringXml.Replace("?", "ŝ")
                    Catch ex As Exception
                    End Try
                    Try
                        stringXml = stringXml.Replace("�", "ŝ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#251;") Then
                    Try
                        stringXml = stringXml.Replace("?", "û")
                    Catch ex As Exception
                    End Try
                    Try
                        stringXml = stringXml.Replace("�", "û")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#373;") Then
                    Try
                        stringXml = stringXml.Replace("?", "ŵ")
                    Catch ex As Exception
                    End Try
                    Try
                        stringXml = stringXml.Replace("�", "ŵ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#375;") Then
                    Try
                        stringXml = stringXml.Replace("?", "ŷ")
                    Catch ex As Exception
                    End Try
                    Try
                        stringXml = stringXml.Replace("�", "ŷ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#7825;") Then
                    Try
                        stringXml = stringXml.Replace("?", "ẑ")
                    Catch ex As Exception
                    End Try
                    Try
                        stringXml = stringXml.Replace("�", "ẑ")
                    Catch ex As Exception

                    End Try
                Else
                    ' When the name has no escaped letter, every '?' is deleted from the response,
                    ' and replacement characters are left as they are.
                    stringXml = stringXml.Replace("?", "")
                End If
                ' A response that is an empty envelope ends work on this ledger. Validation
                ' becomes Yes, and Continue For jumps to the next ledger, skipping both
                ' HttpReplace calls and all parsing.
                If stringXml.Contains("<ENVELOPE></ENVELOPE>") Then
                    Validation = "Yes"
                    Continue For
                Else
                    Validation = "No"
                End If
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try

            Catch ex As Exception


                ' Any exception while requesting or pre-cleaning the response ends the whole
                ' method, not only this ledger. Later ledgers are not requested, the grid is not
                ' written out, and only screen updating is restored.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("No response received from Tally", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information) : GlobalVariable1.EndProgressBar()
                Exit Sub
            End Try
            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try
            verifyResult = Nothing
            verifyResult = RTxt_XML.Text
            verifyResult = stringXml
            Clipboard.SetText(verifyResult)
            ' Worksheets.Add with only the After argument inserts a sheet after the active one and
            ' makes it active. This is the active sheet that the Delete below removes.
            Dim newWS As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Try
                Try
                    ' Carriage returns and line feeds become spaces so the tag patterns below can
                    ' match across what were separate lines. The third pattern needs exactly six
                    ' spaces between its tags.
                    verifyResult = verifyResult.Replace(vbCr, " ")
                Catch ex As Exception
                End Try
                Try
                    verifyResult = verifyResult.Replace(vbLf, " ")
                Catch ex As Exception
                End Try
                ' Empty date elements are removed so they are not counted in the date list. The
                ' length of that list sets how many rows are built for this ledger.
                If verifyResult.Contains("<DSPVCHDATE></DSPVCHDATE>") Then
                    verifyResult = verifyResult.Replace("<DSPVCHDATE></DSPVCHDATE>", "")
                End If
                ' An empty VCHLEDNARREXPLOSION element is placed after every closing credit-amount
                ' tag. Where the response already had one six spaces later, the next step removes
                ' the inserted empty element. Either way, one such element follows the credit
                ' amount.
                If verifyResult.Contains("</DSPVCHCRAMT>") Then
                    verifyResult = verifyResult.Replace("</DSPVCHCRAMT>", "</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>")
                End If
                If verifyResult.Contains("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>") Then
                    verifyResult = verifyResult.Replace("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>", "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>")
                End If
            Catch ex As Exception
            End Try
            stringXml = verifyResult
            Try 'Replacing all double quotes to remove data retrieval error in XML - Last modified on 25th July 2023
                stringXml = stringXml.Replace("""", "").Trim
            Catch ex As Exception

            End Try
            Try
                Clipboard.Clear()
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' DisplayAlerts is set to False right before the delete so Excel deletes the sheet
                ' without asking for confirmation. A failed delete is ignored.
                Globals.ThisAddIn.Application.ActiveSheet.Delete()
            Catch ex As Exception
            End Try
            GlobalVariable1.EndProgressBar()
            WINCER_PF.processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")
            If stringXml = Nothing Then
                GlobalVariable1.EndProgressBar()
            Else
                Try
                    Dim i As String = stringXml
                    ' Removes encoded line breaks and &quot; references so they do not reach the
                    ' cell values.
                    Dim regex As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    Dim your_str As String
                    your_str = regex.Replace(i, "")
                    stringXml = your_str
                Catch ex As Exception
                End Try
            End If
            Try 'Added on 18th July 2023
                ' Character U+0005 is a control character that XML 1.0 does not allow, so it
                ' becomes a space before loading. Left in, it would make the direct load throw and
                ' send this ledger to the file-based load.
                stringXml = stringXml.Replace(ChrW(5), " ")
            Catch ex As Exception

            End Try
            Try
                Dim doc As New XmlDocument()
                Try
                    ' Loading straight from the string is tried first. If that throws, the text is
                    ' passed to GetNewXMLFile, and the document is loaded from test_Db.XML under
                    ' pfFolderPath instead. A failure there falls to the outer catch, which
                    ' records the ledger in NoRecord_All.
                    doc.Load(New StringReader(stringXml))
                Catch ex As Exception
                    GetNewXMLFile(stringXml)
                    doc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try
                Try
                    stringXml = stringXml.Replace("&amp:", "&")
                Catch ex As Exception

                End Try

                ' The absolute path matches the root only when it is named ENVELOPE. Any other
                ' root gives an empty list, and the ledger adds no rows. The names selected below
                ' are direct children of that root, so the response is read as a flat run of
                ' sibling elements whose n-th occurrences belong to the same voucher.
                Dim elemList As XmlNodeList = doc.DocumentElement.SelectNodes("/ENVELOPE")
                Dim VchDspDate As String = Nothing
                ' The six lists are filled in document order and read later by the same index j. A
                ' voucher's date, party, type, number and amounts therefore line up only while
                ' each element kind appears once per voucher.
                Dim VchDate As New ArrayList()
                Dim VchLedAccount As String = Nothing
                Dim VchParty As New ArrayList()
                Dim VchType As String = Nothing
                Dim Voucherby_Type As New ArrayList()
                Dim ExplodeVchNo As String = Nothing
                Dim VchNo_Explode As New ArrayList()
                Dim VchDispDrAmount As String = Nothing
                Dim VchDispDrAmt As New ArrayList()
                Dim VchDispCrAmount As String = Nothing
                Dim VchDispCrAmt As New ArrayList()
                For Each elem As XmlNode In elemList

                    Dim i As Integer = 0
                    Dim vchDateList As XmlNodeList = elem.SelectNodes("DSPVCHDATE")
                    For Each Leveldetail As XmlNode In vchDateList
                        Try
                            VchDspDate = Leveldetail.InnerText
                            ' The date text is wrapped as CDate('...'). The wrapper stays in the
                            ' grid and is stripped from column A only after the rows are pasted
                            ' into the sheet.
                            VchDspDate = "CDate('" & VchDspDate & "')"
                            VchDate.Add(VchDspDate)
                        Catch ex As Exception
                        End Try
                    Next
                    Dim vchLedAccountList As XmlNodeList = elem.SelectNodes("DSPVCHLEDACCOUNT")
                    For Each Leveldetail As XmlNode In vchLedAccountList
                        Try
                            VchLedAccount = Leveldetail.InnerText
                            VchParty.Add(VchLedAccount)
                        Catch ex As Exception
                        End Try
                    Next
                    Dim vchTypeList As XmlNodeList = elem.SelectNodes("DSPVCHTYPE")
                    For Each Leveldetail As XmlNode In vchTypeList
                        Try
                            ' An empty voucher type is stored as "-" so it keeps its slot in the
                            ' list and its cell is not blank. Blank type cells are used later to
                            ' pick rows for deletion.
                            If Leveldetail.InnerText <> "" Then
                                VchType = Leveldetail.InnerText
                            Else
                                VchType = "-"
                            End If
                            Voucherby_Type.Add(VchType)
                        Catch ex As Exception
                        End Try
                    Next
                    Dim vchDspExplodeVchNoList As XmlNodeList = elem.SelectNodes("DSPEXPLVCHNUMBER")
                    For Each Leveldetail As XmlNode In vchDspExplodeVchNoList
                        Try
                            If Leveldetail.InnerText <> "" Then
                                ExplodeVchNo = Leveldetail.InnerText
                                ' The first six characters are dropped, then surrounding spaces
                                ' and the last character. For a 12-character value with no spaces
                                ' at the ends, characters 7 to 11 remain. A value too short for
                                ' this throws, and "-" is added for that voucher.
                                ExplodeVchNo = ExplodeVchNo.Remove(0, 6)
                                ExplodeVchNo = ExplodeVchNo.Trim.Remove(ExplodeVchNo.Trim.Length - 1)
                            Else
                                ExplodeVchNo = "-"
                            End If
                            VchNo_Explode.Add(ExplodeVchNo)
                        Catch ex As Exception
                            ' Unlike the other lists, this one gets a placeholder when reading
                            ' fails. That keeps later voucher numbers at the same positions as
                            ' their dates.
                            VchNo_Explode.Add("-")
                        End Try
                    Next
                    Dim vchDispDRAmtList As XmlNodeList = elem.SelectNodes("DSPVCHDRAMT")
                    For Each Leveldetail As XmlNode In vchDispDRAmtList
                        Try
                            VchDispDrAmount = Leveldetail.InnerText
                            ' Every minus sign is removed from debit amounts, so -1,250.00 becomes
                            ' 1,250.00. Credit amounts below keep theirs.
                            VchDispDrAmount = VchDispDrAmount.Replace("-", "")
                            VchDispDrAmt.Add(VchDispDrAmount)
                        Catch ex As Exception
                        End Try
                    Next
                    Dim vchDispCRAmtList As XmlNodeList = elem.SelectNodes("DSPVCHCRAMT")
                    For Each Leveldetail As XmlNode In vchDispCRAmtList
                        Try
                            VchDispCrAmount = Leveldetail.InnerText
                            VchDispCrAmt.Add(VchDispCrAmount)
                        Catch ex As Exception
                        End Try
                    Next

                    ' Rows are driven by the date count. VchParty.Item(j) is read outside any Try,
                    ' so fewer party names than dates makes it throw. The outer catch then records
                    ' the ledger in NoRecord_All, and rows already added for this ledger stay in
                    ' the grid.
                    For j As Integer = 0 To vchDateList.Count - 1
                        Dim _partyName_ As String = LCase(VchParty.Item(j).ToString)
                        ' Only vouchers whose party name contains gst, in any letter case, become
                        ' rows. Example: Input CGST 9% lowers to input cgst 9% and is kept, while
                        ' Office Rent is skipped.
                        If _partyName_.Contains("gst") Then
                        Else
                            Continue For
                        End If
                        ' The row is added before any cell is set, and each cell is written in its
                        ' own Try. A missing entry in one list leaves just that cell empty. Cells
                        ' 0 to 6 become sheet columns A to G, which the formatting below relies
                        ' on.
                        DGV_LedVch_Summary.Rows.Add()
                        Try : DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(0).Value = (VchDate.Item(j)) : Catch ex As Exception : End Try 'Date
                        Try
                            ' The cell takes the ledger's own name, not the escaped form sent in
                            ' the request.
                            Ledger = Ledger.Replace("&amp;", "&")
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(1).Value = eachLedger.ToString 'Ledger Name - Added on 08th June 2023 
                        Catch ex As Exception : End Try
                        Try : DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(2).Value = (VchParty.Item(j)) : Catch ex As Exception : End Try 'Party Name 
                        Try : DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(3).Value = (Voucherby_Type.Item(j)) : Catch ex As Exception : End Try 'Vch Type
                        Try : DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(4).Value = (VchNo_Explode.Item(j)) : Catch ex As Exception : End Try 'Vch No
                        Try : DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(5).Value = (VchDispDrAmt.Item(j)) : Catch ex As Exception : End Try 'Debit Value
                        Try : DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(6).Value = (VchDispCrAmt.Item(j)) : Catch ex As Exception : End Try 'Credit Value
                    Next
                Next

            Catch ex As Exception
                ' A parsing or grid failure for one ledger is recorded under its escaped name, and
                ' the loop continues with the next ledger.
                NoRecord_All.Add(Ledger)
                GlobalVariable1.EndProgressBar()
            End Try

        Next
        ' RowCount covers all ledgers together, so this placeholder sheet appears only when no
        ' ledger produced a single gst row.
        If DGV_LedVch_Summary.RowCount = 0 Then
            GlobalVariable1.EndProgressBar()
            Dim newWS As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim sName As String = GlobalVariable1.GFName
            Try
                ' The sheet is named Vch_ plus what ListOfSheetNames returns for GFName. If that
                ' lookup or the rename fails, the sheet keeps the name Excel gave it.
                SheetFileName = GlobalVariable1.ListOfSheetNames(sName)
                Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.Selection.Font.Bold = True
            Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
        Else
            Validation = "No"
            Dim newWS As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim sName As String = GlobalVariable1.GFName
            Try
                SheetFileName = GlobalVariable1.ListOfSheetNames(sName)
                Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
            Catch ex As Exception

            End Try
            Try
                GlobalVariable1.Delimiters()
            Catch ex As Exception
            End Try
            Dim ColumnsCount As Integer = 0
            ' Row 1 takes the grid's header texts, one per grid column, so sheet columns follow
            ' the grid's column order.
            For ColumnsCount = 0 To (DGV_LedVch_Summary.Columns.Count - 1)
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, ColumnsCount + 1) = DGV_LedVch_Summary.Columns(ColumnsCount).HeaderText.ToString()
            Next
            Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            With xlWorkSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True

                ' Copying without header text puts only the data rows on the clipboard as
                ' tab-separated Unicode text. Pasting it with the target range selected fills the
                ' cells from A2. The last row is RowCount + 1 because row 1 holds the headers, so
                ' 40 grid rows end on row 41.
                DGV_LedVch_Summary.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_LedVch_Summary.SelectAll()
                Dim dataString As String = TryCast(DGV_LedVch_Summary.GetClipboardContent().
                      GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(dataString, TextDataFormat.UnicodeText)
                .Range("A2:" & GlobalVariable1.ConvertToLetter(DGV_LedVch_Summary.ColumnCount) & DGV_LedVch_Summary.RowCount + 1, misValue).Select()
                .Paste()
                Clipboard.Clear()
            End With
            releaseObject1(xlWorkSheet)
            With Globals.ThisAddIn.Application.ActiveSheet
                .Tab.ColorIndex = 33
                .columns.autofit()
                .UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                .UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                .Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                .Rows(2).Select()
                ' Row 2 is selected before FreezePanes so the frozen split falls just below the
                ' header row.
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                .cells(1, 1).select()
                With .Cells(1, 1)
                    .Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                    .EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                    .EntireRow.font.bold = True
                End With
                .columns.autofit()
                ' After autofit, each used column wider than 80 is capped at 80 and set to wrap,
                ' so long text makes rows taller instead of columns wider.
                For i As Object = 0 To .UsedRange.columns.count - 1
                    .cells(1, i + 1).entirecolumn.select()
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        .cells(1, i + 1).entirecolumn.WrapText = True
                    End If
                    .cells(1, i + 1).select()
                Next
            End With
            GlobalVariable1.FreezeHeaderRow()
            If DGV_LedVch_Summary.RowCount = 0 Or Validation = "Yes" Then
                Exit Sub
            End If
            With Globals.ThisAddIn.Application
                .DisplayAlerts = False
            End With

            With Globals.ThisAddIn.Application.ActiveSheet
                .Columns("A:A").Select()
                ' Column A still holds the CDate(' and ') wrappers added while parsing. These two
                ' replacements strip both parts, leaving the date text in the cell.
                Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            End With
            Try
                GlobalVariable1.HormoniseColName()
            Catch ex As Exception
            End Try
            With Globals.ThisAddIn.Application.ActiveSheet
                .cells(1, 1).select()
                Try
                    With Globals.ThisAddIn.Application
                        ' Alignment follows the grid order: A (date) is right-aligned, B to D
                        ' (ledger, party, type) are left-aligned, and E to G (number, debit,
                        ' credit) are right-aligned.
                        .ActiveSheet.Range("A2").Select()
                        .Selection.entirecolumn.select()
                        .Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                        .ActiveSheet.Range("B2:D2").Select()
                        .Selection.entirecolumn.select()
                        .Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                        .ActiveSheet.Range("E2:G2").Select()
                        .Selection.entirecolumn.select()
                        .Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                        .ActiveSheet.cells(1, 1).select()
                    End With
                Catch ex As Exception
                End Try

                Try
                    .Columns("F:G").EntireColumn.Select()
                    ' F and G hold the debit and credit amounts, so only those two columns take
                    ' the Comma style.
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception
                End Try
                Try
                    .Range("A1").Select
                    Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                    .cells(1, 1).select()
                Catch ex As Exception
                End Try
                '########## Added on 16th May 2023 ############
                Try
                    ' Column D holds the voucher type, which parsing fills with "-" when empty. A
                    ' blank D cell therefore marks a row whose type entry was missing from the
                    ' list. SpecialCells raises an error when no blank cell exists, and the empty
                    ' catch lets that case pass.
                    .Columns("D").SpecialCells(XlCellType.xlCellTypeBlanks).EntireRow.Delete()
                    .cells(1, 1).select()
                Catch ex As Exception
                End Try
                Try 'Added on 09th Dec 2022
                    .Range("A1").Select()
                    ' The sort keys are date, voucher type and voucher number, in that order, over
                    ' the whole sheet with row 1 as the header. The sort object is taken from the
                    ' worksheet named LedgerName1. If no sheet has that name, the exception skips
                    ' the sort.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Clear()
                    With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields
                        .Add(Key:=Globals.ThisAddIn.Application.Range("A2:A1048576"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal) ' Date
                        .Add(Key:=Globals.ThisAddIn.Application.Range("D2:D1048576"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal) ' Vch Type
                        .Add(Key:=Globals.ThisAddIn.Application.Range("E2:E1048576"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal) ' Vch No
                    End With
                    With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort
                        .SetRange(Globals.ThisAddIn.Application.Range("A1:XFD1048576"))
                        .Header = XlYesNoGuess.xlYes
                        .MatchCase = False
                        .Orientation = Microsoft.Office.Interop.Excel.Constants.xlTopToBottom
                        .SortMethod = XlSortMethod.xlPinYin
                        .Apply()
                    End With
                Catch ex As Exception
                End Try
                Try
                    If Chk_Parent.Checked = True Or Chk_PrimaryGroup.Checked = True Then
                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        Globals.ThisAddIn.Application.ScreenUpdating = False
                        ' ActShtName is given this sheet's name just before
                        ' AddingParentAndPrimaryGroup is called. That call runs when either box is
                        ' checked.
                        ActShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                        AddingParentAndPrimaryGroup()
                    End If
                Catch ex As Exception
                End Try
                ' When primary group columns were not requested, the headers CorrLN_PrimaryGroup
                ' and LN_PrimaryGroup are looked up in row 1 and their columns deleted. Find
                ' returns Nothing when a header is absent, so Select throws and that step is
                ' skipped. Each header has its own Try, so one missing header does not stop the
                ' other.
                If Chk_PrimaryGroup.Checked = False Then
                    Try
                        .Rows("1:1").Select
                        Globals.ThisAddIn.Application.Selection.Find(What:="CorrLN_PrimaryGroup", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas, LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, SearchDirection:=XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
                        Dim StrValue11 As String = Globals.ThisAddIn.Application.Selection.Address
                        ' The found cell's address is passed through RemoveAlpha to build the
                        ' reference that Columns uses to delete the whole column.
                        StrValue11 = RemoveAlpha(StrValue11)
                        .columns(StrValue11 & ":" & StrValue11).Delete
                        .Range("A1").Select
                    Catch ex As Exception
                    End Try
                    Try
                        .Rows("1:1").Select
                        Globals.ThisAddIn.Application.Selection.Find(What:="LN_PrimaryGroup", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas, LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, SearchDirection:=XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
                        Dim StrValue11 As String = Globals.ThisAddIn.Application.Selection.Address
                        StrValue11 = RemoveAlpha(StrValue11)
                        .columns(StrValue11 & ":" & StrValue11).Delete
                        .Range("A1").Select
                    Catch ex As Exception
                    End Try
                End If
                ' The same lookup and delete runs for the parent headers. Find matches whole
                ' cells, so LN_Parent cannot match the CorrLN_Parent header, and the two steps do
                ' not interfere.
                If Chk_Parent.Checked = False Then
                    Try
                        .Rows("1:1").Select
                        Globals.ThisAddIn.Application.Selection.Find(What:="CorrLN_Parent", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas, LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, SearchDirection:=XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
                        Dim StrValue11 As String = Globals.ThisAddIn.Application.Selection.Address
                        StrValue11 = RemoveAlpha(StrValue11)
                        .columns(StrValue11 & ":" & StrValue11).Delete
                        .Range("A1").Select
                    Catch ex As Exception
                    End Try
                    Try
                        .Rows("1:1").Select
                        Globals.ThisAddIn.Application.Selection.Find(What:="LN_Parent", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas, LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, SearchDirection:=XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
                        Dim StrValue11 As String = Globals.ThisAddIn.Application.Selection.Address
                        StrValue11 = RemoveAlpha(StrValue11)
                        .columns(StrValue11 & ":" & StrValue11).Delete
                        .Range("A1").Select
                    Catch ex As Exception
                    End Try
                End If

            End With

            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                ' AutoFilter called with no arguments toggles the filter arrows for the region
                ' around A1.
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception
            End Try
            Try
                ' This removes the file used when loading straight from the string failed. This
                ' branch is reached only when the grid has rows.
                If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try
        End If


    End Sub


End Class
