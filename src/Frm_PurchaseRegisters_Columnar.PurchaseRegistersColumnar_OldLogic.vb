' Builds a columnar purchase register in the active Excel workbook from ledger voucher data. For
' each ledger checked in Chk_SelectLedger, the code escapes the name for XML and puts a "Ledger
' Vouchers" export request for the Ext_StrDate to Ext_EndDate range into
' GlobalVariable1.RequestXML. It then reads the reply from GlobalVariable1.Response_TallyRequest,
' cleans the text, and loads the repeating ENVELOPE children as parallel lists into rows of
' DGV_LedVch_Summary. The grid is pasted to a new sheet, reshaped, and collapsed into distinct
' rows by a grouping query run through GlobalVariable1 and FrmNavigate. The result is sorted,
' given a NetAmount column and handed to PurchaseRegisterColumnarMacro. Most steps act on
' whichever sheet is active or selected, so the order of the Select, Add and Delete calls carries
' the state from one step to the next, together with the members Ledger, SheetFileName, PSheetName
' and ResultShtName.
Imports System.IO
Imports System.Management
Imports System.Text.RegularExpressions
Imports System.Xml
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_PurchaseRegisters_Columnar
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the whole extraction and report build for the checked ledgers. Almost every step sits
    ''' in its own Try with an empty Catch, so a failing step is skipped and the next one runs
    ''' against whatever sheet and selection the previous step left behind. Only the Catch of the
    ''' large inner block reports an error to the user and returns.
    ''' </summary>
    Private Sub PurchaseRegistersColumnar_OldLogic()
        ' With no ledger checked, the method shows a message and returns before it touches the
        ' workbook, the progress bar or GlobalVariable1.RequestXML.
        If Chk_SelectLedger.CheckedItems.Count = 0 Then
            MessageBox.Show("Please Enter/ Select a ledger name", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        ' This outer Try has an empty Catch. An error in the later reshaping steps that escapes
        ' their own Try blocks skips the rest of this block, and the method then goes on to the
        ' NetAmount step below.
        Try
            ' CombinedString carries one ledger's reply through every cleaning and parsing step.
            ' It is reset from the reply at the start of each pass through the loop.
            Dim CombinedString As String = Nothing
            Dim Commpany_ExtractResult As String
            ' RequestXML is cleared once here and overwritten for each ledger. After the loop it
            ' holds the request built for the last ledger that reached that step.
            GlobalVariable1.RequestXML = Nothing

            Try
                GlobalVariable1.STartProgressBar()
                PRISAREX_PF.processThread.Show("Extracting the Results...Please wait...")
                ' Ledger is not declared in this method, so it is a member of the form. It holds
                ' the escaped name while the request is built, and the decoded name once rows have
                ' been written for that ledger.
                For Each LedgerV In Chk_SelectLedger.CheckedItems
                    Ledger = LedgerV.ToString
                    ' Each check below runs in turn, so a name is rewritten for every listed
                    ' character it contains. The ampersand and angle brackets have to become &amp;,
                    ' &lt; and &gt; for the name to sit inside the LEDGERNAME element.
                    If Ledger.Contains("&") Then
                        Try
                            Ledger = Ledger.Replace("&", "&amp;")
                        Catch ex As Exception

                        End Try
                    End If
                    ' The ampersand is escaped before the angle brackets. If the order were
                    ' reversed, the "&" inside "&lt;" would be escaped again and "A<B" would be
                    ' sent as "A&amp;lt;B". With this order, "A<B & C" becomes "A&lt;B &amp; C".
                    Ledger = Ledger.Replace("<", "&lt;").Replace(">", "&gt;")
                    If Ledger.Contains("'") Then
                        Try

                        Catch ex As Exception

                        End Try
                    End If
                    ' Double quotes are dropped rather than escaped, so the name is sent without
                    ' them: a name written as Ab"c goes out as Abc.
                    If Ledger.Contains("""") Then
                        Try
                            Ledger = Ledger.Replace("""", "")
                        Catch ex As Exception

                        End Try
                    End If
                    ' Each letter in this list is replaced by its decimal numeric character
                    ' reference, for example "Ô" becomes "&#212;". These replacements run after
                    ' the ampersand step, so the "&" that opens each new reference is not turned
                    ' into "&amp;".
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
                        ' The request asks for the Ledger Vouchers report in XML for one ledger,
                        ' with the from and to dates set from the two date pickers. Each date is
                        ' written as day/month/year with no zero padding, so a day of 5 and a
                        ' month of 3 give "5/3/" followed by the four-digit year. Ledger is
                        ' inserted as already escaped, which keeps the request well-formed XML.
                        GlobalVariable1.RequestXML = "<ENVELOPE>" _
                         + "<HEADER>" _
                         + "<VERSION>1</VERSION>" _
                         + "<TALLYREQUEST>Export</TALLYREQUEST>" _
                         + "<TYPE>Data</TYPE>" _
                         + "<ID>Ledger Vouchers</ID>" _
                         + "</HEADER>" _
                         + "<BODY>" _
                         + "<DESC>" _
                         + "<STATICVARIABLES>" _
                         + "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" _
                         + "<LEDGERNAME>" + Ledger + "</LEDGERNAME>" _
                         + "</STATICVARIABLES>" _
                          + "<TDL>" _
                          + "<TDLMESSAGE>" _
                          + "<REPORT NAME=""Ledger Vouchers"" ISMODIFY=""Yes"">" _
                          + "<ADD> SET:ExplodeVNum :""Yes""</ADD>" _
                          + "<ADD> SET: ExplodeFlag :""No""</ADD>" _
                          + "<ADD> SET: SVFROMDATE :""" & Ext_StrDate.Value.Day & "/" & Ext_StrDate.Value.Month & "/" & Ext_StrDate.Value.Year & """</ADD>" _
                          + "<ADD> SET: SVTODATE :""" & Ext_EndDate.Value.Day & "/" & Ext_EndDate.Value.Month & "/" & Ext_EndDate.Value.Year & """</ADD>" _
                          + "<ADD> SET:ExplodeNarrFlag :""No""</ADD>" _
                          + "</REPORT>" _
                          + "</TDLMESSAGE>" _
                          + "</TDL>" _
                          + "</DESC>" _
                          + "</BODY>" _
                          + "</ENVELOPE>"
                        CombinedString = Nothing
                        ' The reply is read only after RequestXML has been set for this ledger.
                        ' Any exception while building the request or reading the reply goes to
                        ' the Catch below, which reports no response and moves on to the next
                        ' ledger.
                        CombinedString = GlobalVariable1.Response_TallyRequest

                        ' The letter sent as a character reference is put back where the ledger
                        ' name in the response shows "?" for it, and wherever the response shows
                        ' U+FFFD. Only the first matching branch runs, so one letter is restored
                        ' per ledger.
                        If Ledger.Contains("&#194;") Then
                            Try
                                CombinedString = CombinedString.Replace(Ledger.Replace("&#194;", "?"), Ledger.Replace("&#194;", "Â"))
                            Catch ex As Exception

                            End Try
                            Try
                                CombinedString = CombinedString.Replace("�", "Â")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#264;") Then
                            Try
                                CombinedString = CombinedString.Replace(Ledger.Replace("&#264;", "?"), Ledger.Replace("&#264;", "Ĉ"))
                            Catch ex As Exception

                            End Try
                            Try
                                CombinedString = CombinedString.Replace("�", "Ĉ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#202;") Then
                            Try
                                CombinedString = CombinedString.Replace(Ledger.Replace("&#202;", "?"), Ledger.Replace("&#202;", "Ê"))
                            Catch ex As Exception

                            End Try
                            Try
                                CombinedString = CombinedString.Replace("�", "Ê")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#284;") Then
                            Try
                                CombinedString = CombinedString.Replace(Ledger.Replace("&#284;", "?"), Ledger.Replace("&#284;", "Ĝ"))
                            Catch ex As Exception

                            End Try
                            Try
                                CombinedString = CombinedString.Replace("�", "Ĝ")
                            Catch ex As Exception

                            End Try

                        ElseIf Ledger.Contains("&#292;") Then
                            Try
                                CombinedString = CombinedString.Replace(Ledger.Replace("&#292;", "?"), Ledger.Replace("&#292;", "Ĥ"))
                            Catch ex As Exception

                            End Try
                            Try
                                CombinedString = CombinedString.Replace("�", "Ĥ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#206;") Then
                            Try
                                CombinedString = CombinedString.Replace(Ledger.Replace("&#206;", "?"), Ledger.Replace("&#206;", "Î"))
                            Catch ex As Exception

                            End Try
                            Try
                                CombinedString = CombinedString.Replace("�", "Î")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#308;") Then
                            Try
                                CombinedString = CombinedString.Replace(Ledger.Replace("&#308;", "?"), Ledger.Replace("&#308;", "Ĵ"))
                            Catch ex As Exception

                            End Try
                            Try
                                CombinedString = CombinedString.Replace("�", "Ĵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#212;") Then
                            Try
                                CombinedString = CombinedString.Replace(Ledger.Replace("&#212;", "?"), Ledger.Replace("&#212;", "Ô"))
                            Catch ex As Exception

                            End Try
                            Try
                                CombinedString = CombinedString.Replace("�", "Ô")
                            Catch ex As Exception

                            End Try

                        ElseIf Ledger.Contains("&#348;") Then
                            Try
                                CombinedString = CombinedString.Replace(Ledger.Replace("&#348;", "?"), Ledger.Replace("&#348;", "Ŝ"))
                            Catch ex As Exception

                            End Try
                            Try
                                CombinedString = CombinedString.Replace("�", "Ŝ")
                            Catch ex As Exception

                            End Try

                        ElseIf Ledger.Contains("&#219;") Then
                            Try
                                CombinedString = CombinedString.Replace(Ledger.Replace("&#219;", "?"), Ledger.Replace("&#219;", "Û"))
                            Catch ex As Exception

                            End Try
                            Try
                                CombinedString = CombinedString.Replace("�", "Û")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#372;") Then
                            Try
                                CombinedString = CombinedString.Replace(Ledger.Replace("&#372;", "?"), Ledger.Replace("&#372;", "Ŵ"))
                            Catch ex As Exception

                            End Try
                            Try
                                CombinedString = CombinedString.Replace("�", "Ŵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#374;") Then
                            Try
                                CombinedString = CombinedString.Replace(Ledger.Replace("&#374;", "?"), Ledger.Replace("&#374;", "Ŷ"))
                            Catch ex As Exception

                            End Try
                            Try
                                CombinedString = CombinedString.Replace("�", "Ŷ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#7824;") Then
                            Try
                                CombinedString = CombinedString.Replace(Ledger.Replace("&#7824;", "?"), Ledger.Replace("&#7824;", "Ẑ"))
                            Catch ex As Exception

                            End Try
                            Try
                                CombinedString = CombinedString.Replace("�", "Ẑ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#226;") Then
                            Try
                                CombinedString = CombinedString.Replace(Ledger.Replace("&#226;", "?"), Ledger.Replace("&#226;", "â"))
                            Catch ex As Exception

                            End Try
                            Try
                                CombinedString = CombinedString.Replace("�", "â")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#265;") Then
                            Try
                                CombinedString = CombinedString.Replace(Ledger.Replace("&#265;", "?"), Ledger.Replace("&#265;", "ĉ"))
                            Catch ex As Exception

                            End Try
                            Try
                                CombinedString = CombinedString.Replace("�", "ĉ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#234;") Then
                            Try
                                CombinedString = CombinedString.Replace(Ledger.Replace("&#234;", "?"), Ledger.Replace("&#234;", "ê"))
                            Catch ex As Exception

                            End Try
                            Try
                                CombinedString = CombinedString.Replace("�", "ê")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#285;") Then
                            Try
                                CombinedString = CombinedString.Replace(Ledger.Replace("&#285;", "?"), Ledger.Replace("&#285;", "ĝ"))
                            Catch ex As Exception

                            End Try
                            Try
                                CombinedString = CombinedString.Replace("�", "ĝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#293;") Then
                            Try
                                CombinedString = CombinedString.Replace(Ledger.Replace("&#293;", "?"), Ledger.Replace("&#293;", "ĥ"))
                            Catch ex As Exception

                            End Try
                            Try
                                CombinedString = CombinedString.Replace("�", "ĥ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#238;") Then
                            Try
                                CombinedString = CombinedString.Replace(Ledger.Replace("&#238;", "?"), Ledger.Replace("&#238;", "î"))
                            Catch ex As Exception

                            End Try
                            Try
                                CombinedString = CombinedString.Replace("�", "î")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#309;") Then
                            Try
                                CombinedString = CombinedString.Replace(Ledger.Replace("&#309;", "?"), Ledger.Replace("&#309;", "ĵ"))
                            Catch ex As Exception

                            End Try
                            Try
                                CombinedString = CombinedString.Replace("�", "ĵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#244;") Then
                            Try
                                ' Worked example for one branch: for a Ledger of "R&#244;t", every
                                ' "R?t" in the reply becomes "Rôt". Any U+FFFD left elsewhere in
                                ' the reply is also turned into "ô".
                                CombinedString = CombinedString.Replace(Ledger.Replace("&#244;", "?"), Ledger.Replace("&#244;", "ô"))
                            Catch ex As Exception

                            End Try
                            Try
                                CombinedString = CombinedString.Replace("�", "ô")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#349;") Then
                            Try
                                CombinedString = CombinedString.Replace(Ledger.Replace("&#349;", "?"), Ledger.Replace("&#349;", "ŝ"))
                            Catch ex As Exception

                            End Try
                            Try
                                CombinedString = CombinedString.Replace("�", "ŝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#251;") Then
                            Try
                                CombinedString = CombinedString.Replace(Ledger.Replace("&#251;", "?"), Ledger.Replace("&#251;", "û"))
                            Catch ex As Exception

                            End Try
                            Try
                                CombinedString = CombinedString.Replace("�", "û")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#373;") Then
                            Try
                                CombinedString = CombinedString.Replace(Ledger.Replace("&#373;", "?"), Ledger.Replace("&#373;", "ŵ"))
                            Catch ex As Exception

                            End Try
                            Try
                                CombinedString = CombinedString.Replace("�", "ŵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#375;") Then
                            Try
                                CombinedString = CombinedString.Replace(Ledger.Replace("&#375;", "?"), Ledger.Replace("&#375;", "ŷ"))
                            Catch ex As Exception

                            End Try
                            Try
                                CombinedString = CombinedString.Replace("�", "ŷ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#7825;") Then
                            Try
                                CombinedString = CombinedString.Replace(Ledger.Replace("&#7825;", "?"), Ledger.Replace("&#7825;", "ẑ"))
                            Catch ex As Exception

                            End Try
                            Try
                                CombinedString = CombinedString.Replace("�", "ẑ")
                            Catch ex As Exception

                            End Try
                        Else
                            ' When the name holds no character reference, every "?" in the reply
                            ' is removed, not only those in the ledger name. A voucher text such
                            ' as "Q?A" becomes "QA".
                            CombinedString = CombinedString.Replace("?", "")
                        End If

                        ' A reply that is only an empty ENVELOPE carries no vouchers for this
                        ' ledger. Continue For skips all parsing for it, so it adds no rows to the
                        ' grid and no scratch sheet.
                        If CombinedString.Contains("<ENVELOPE></ENVELOPE>") Then
                            Continue For
                        End If

                        Try
                            ' HttpReplace runs inside its own Try, so an error there does not
                            ' reach the Catch below, which would report the ledger as having no
                            ' response.
                            GlobalVariable1.HttpReplace()
                        Catch ex As Exception

                        End Try


                    Catch ex As Exception
                        ' Reached when building the request or reading the reply throws. The
                        ' progress bar is ended, screen updating is turned back on, the user is
                        ' told that no response came back, and Continue For goes straight to the
                        ' next checked ledger without parsing anything for this one.
                        GlobalVariable1.EndProgressBar()
                        Globals.ThisAddIn.Application.ScreenUpdating = True

                        MessageBox.Show("No response received from Tally", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

                        GlobalVariable1.EndProgressBar()
                        Continue For
                    End Try
                    Try
                        GlobalVariable1.HttpReplace()
                    Catch ex As Exception

                    End Try

                    Commpany_ExtractResult = Nothing
                    Commpany_ExtractResult = RTxt_XML1.Text
                    ' Commpany_ExtractResult ends up holding the reply text from CombinedString.
                    ' The next steps edit this copy and then write it back into CombinedString.
                    Commpany_ExtractResult = CombinedString

                    ' The reply goes onto the clipboard, and a scratch sheet is added after the
                    ' active sheet. Worksheets.Add makes the new sheet active, which is why the
                    ' ActiveSheet.Delete further down removes this scratch sheet and not the
                    ' user's sheet.
                    Clipboard.SetText(Commpany_ExtractResult)
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(System.Reflection.Missing.Value, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                    Try
                        Try
                            ' Carriage returns and line feeds become spaces, so the whole reply is
                            ' on one line. The exact "      " gap matched a few steps below
                            ' depends on the spaces produced here.
                            Commpany_ExtractResult = Commpany_ExtractResult.Replace(vbCr, " ")
                        Catch ex As Exception

                        End Try
                        Try
                            Commpany_ExtractResult = Commpany_ExtractResult.Replace(vbLf, " ")
                        Catch ex As Exception

                        End Try

                        ' Empty DSPVCHDATE elements are removed. The row count further down is
                        ' taken from the number of DSPVCHDATE nodes, so an empty date element adds
                        ' no grid row.
                        If Commpany_ExtractResult.Contains("<DSPVCHDATE></DSPVCHDATE>") Then
                            Commpany_ExtractResult = Commpany_ExtractResult.Replace("<DSPVCHDATE></DSPVCHDATE>", "")
                        End If

                        If Commpany_ExtractResult.Contains("</DSPVCHCRAMT>") Then
                            ' An empty VCHLEDNARREXPLOSION element is added after every closing
                            ' DSPVCHCRAMT tag. Where a real VCHLEDNARREXPLOSION follows after
                            ' exactly six spaces, the next step removes the added empty one again.
                            ' In that layout, each credit amount ends up followed by a single
                            ' narration element.
                            Commpany_ExtractResult = Commpany_ExtractResult.Replace("</DSPVCHCRAMT>", "</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>")
                        End If

                        If Commpany_ExtractResult.Contains("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>") Then
                            Commpany_ExtractResult = Commpany_ExtractResult.Replace("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>", "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>")
                        End If
                    Catch ex As Exception

                    End Try
                    CombinedString = Commpany_ExtractResult

                    Try
                        ' All double quotes are removed and the ends are trimmed before the text
                        ' is matched by the pattern and parsed as XML. Attribute values in the
                        ' reply would therefore have no quotes by the time they are parsed.
                        CombinedString = CombinedString.Replace("""", "").Trim()
                    Catch ex As Exception

                    End Try
                    Try
                        Clipboard.Clear()
                    Catch ex As Exception

                    End Try
                    Try
                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        ' DisplayAlerts is turned off first so that Excel deletes the scratch
                        ' sheet added above without asking for confirmation. This setting stays
                        ' off for the rest of the method.
                        Globals.ThisAddIn.Application.ActiveSheet.Delete()
                    Catch ex As Exception

                    End Try

                    GlobalVariable1.EndProgressBar()
                    ' At this point Ledger is still in its escaped form, so a name with "&" is
                    ' shown in the status text as "&amp;".
                    PRISAREX_PF.processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")
                    ' In Visual Basic, comparing a String to Nothing with = is also true for an
                    ' empty string. An empty reply therefore skips the pattern step and goes
                    ' straight to parsing.
                    If CombinedString = Nothing Then
                        GlobalVariable1.EndProgressBar()
                    Else
                        Try
                            Dim Text As String = CombinedString
                            ' Encoded CR/LF and &quot; are removed from the text, so
                            ' "A&#13;&#10;B" becomes "AB". The grid is later copied as
                            ' tab-separated text with a line break between rows, so a line break
                            ' left inside a value would split one voucher across two sheet rows.
                            Const pattern As String = "&#13;&#10;|&#10;|&#13;|&quot;"
                            Dim rgx As New Regex(pattern, RegexOptions.Compiled)
                            Dim result = rgx.Replace(Text, "")
                            CombinedString = result

                        Catch ex As Exception

                        End Try
                    End If
                    Try
                        Dim xD As New Xml.XmlDocument()
                        Try
                            ' The text is parsed directly first. If parsing fails, the code calls
                            ' GetNewXMLFile with the same text and loads test_Db.XML from the
                            ' PRISAREX\T_CAAT folder under GlobalVariable1.pfFolderPath. That file
                            ' is deleted during sheet formatting once the grid has rows. If the
                            ' second load also throws, the Catch at the end of this block ends the
                            ' progress bar and the ledger adds no rows.
                            xD.Load(New StringReader(CombinedString))
                        Catch ex As Exception
                            GetNewXMLFile(CombinedString)
                            xD.Load(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT" & "\test_Db.XML")

                        End Try
                        Try
                            CombinedString = CombinedString.Replace("&amp:", "&")
                        Catch ex As Exception

                        End Try

                        Dim xnList As XmlNodeList
                        ' "/ENVELOPE" is an absolute path, so the list holds the root element only
                        ' when the root is ENVELOPE. The outer For Each therefore runs at most
                        ' once per reply, and each SelectNodes below reads direct children of
                        ' ENVELOPE only.
                        xnList = xD.DocumentElement.SelectNodes("/ENVELOPE")
                        Dim outputdate As String = Nothing
                        ' The six lists are parallel. The n-th entry of each is meant to belong to
                        ' the n-th voucher, matched by position alone. They are created anew for
                        ' each ledger, so no entries carry over from one ledger to the next.
                        Dim Dspvchdate As New ArrayList()
                        Dim OutputDspvchaccount As String = Nothing
                        Dim Dspvchaccount As New ArrayList()
                        Dim outputtype As String = Nothing
                        Dim typearray As New ArrayList()
                        Dim outputvch As String = Nothing
                        Dim vchnumber As New ArrayList()
                        Dim outputdramt As String = Nothing
                        Dim dramtarray As New ArrayList()
                        Dim outputcramt As String = Nothing
                        Dim cramtarray As New ArrayList()
                        Dim OutputNarration As String = Nothing
                        Dim Narration As New ArrayList()
                        For Each xn As XmlNode In xnList
                            Dim i As Integer = 0
                            Dim xnnodestockgroupname As XmlNodeList = xn.SelectNodes("DSPVCHDATE")
                            For Each xnstockgroupname As XmlNode In xnnodestockgroupname
                                Try
                                    outputdate = xnstockgroupname.InnerText
                                    ' Each date is kept as the text "CDate('X')", where X is the
                                    ' reply value. Once the grid is pasted, the CDate(' and ')
                                    ' parts are removed from column A by a sheet Replace.
                                    outputdate = "CDate('" + outputdate + "')"
                                    Dspvchdate.Add(outputdate)
                                Catch ex As Exception

                                End Try
                            Next
                            Dim xnnodestockgroup2 As XmlNodeList = xn.SelectNodes("DSPVCHLEDACCOUNT")
                            For Each xnstockgroup2 As XmlNode In xnnodestockgroup2
                                Try
                                    OutputDspvchaccount = xnstockgroup2.InnerText
                                    Dspvchaccount.Add(OutputDspvchaccount)
                                Catch ex As Exception

                                End Try
                            Next
                            Dim xnnodeparentgroupname As XmlNodeList = xn.SelectNodes("DSPVCHTYPE")

                            For Each xnparentgroupname As XmlNode In xnnodeparentgroupname
                                Try
                                    ' An empty voucher type is stored as "-" rather than skipped,
                                    ' so typearray keeps one entry per DSPVCHTYPE node. The
                                    ' blank-cell row deletion on column D below then only removes
                                    ' rows for which no type entry existed at all.
                                    If xnparentgroupname.InnerText <> "" Then
                                        outputtype = xnparentgroupname.InnerText
                                    Else
                                        outputtype = "-"
                                    End If
                                    typearray.Add(outputtype.ToString)
                                Catch ex As Exception

                                End Try
                            Next
                            Dim xnnodeparentgroupname2 As XmlNodeList = xn.SelectNodes("DSPEXPLVCHNUMBER")

                            For Each xnparentgroupname As XmlNode In xnnodeparentgroupname2
                                Try
                                    If xnparentgroupname.InnerText <> "" Then
                                        outputvch = xnparentgroupname.InnerText
                                        ' The first six characters are dropped, the rest is
                                        ' trimmed, and the last character is dropped. For example,
                                        ' "XXXXXX 42)" gives " 42)", then "42)", then "42". A
                                        ' value of six characters or fewer throws here, and the
                                        ' Catch adds nothing for that node. Later numbers in
                                        ' vchnumber then sit one position earlier than their
                                        ' dates.
                                        outputvch = outputvch.Remove(0, 6).Trim()
                                        outputvch = outputvch.Remove(outputvch.Length - 1)
                                    Else
                                        outputvch = "-"
                                    End If
                                    vchnumber.Add(outputvch.ToString)
                                Catch ex As Exception

                                End Try
                            Next


                            Dim xnnodecountry As XmlNodeList = xn.SelectNodes("DSPVCHDRAMT")
                            For Each xncountry As XmlNode In xnnodecountry
                                Try
                                    outputdramt = xncountry.InnerText
                                    ' Every minus sign is removed from debit amounts, so
                                    ' "-1,500.00" is stored as "1,500.00". Credit amounts are
                                    ' stored as they come.
                                    outputdramt = outputdramt.Replace("-", "")
                                    dramtarray.Add(outputdramt.ToString)
                                Catch ex As Exception

                                End Try
                            Next
                            Dim xnnodecountry2 As XmlNodeList = xn.SelectNodes("DSPVCHCRAMT")
                            For Each xncountry As XmlNode In xnnodecountry2
                                Try
                                    outputcramt = xncountry.InnerText
                                    cramtarray.Add(outputcramt.ToString)
                                Catch ex As Exception

                                End Try
                            Next
                            ' One grid row is added per DSPVCHDATE node. A list shorter than that
                            ' makes the index lookup throw for the last rows, the Catch leaves
                            ' those cells empty, and the rest of the row is still filled.
                            Dim cntDelete As Integer = xnnodestockgroupname.Count - 1

                            For stockcounter = 0 To cntDelete
                                DGV_LedVch_Summary.Rows.Add()
                                Try
                                    DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(0).Value = Dspvchdate(stockcounter)
                                Catch ex As Exception

                                End Try
                                Try
                                    ' The &amp;, &lt;, &gt; or character reference added for the
                                    ' request is turned back into its character for display in the
                                    ' grid.
                                    Ledger = Regex.Replace(Ledger, "&#(\d+);", Function(m) Char.ConvertFromUtf32(CInt(m.Groups(1).Value))).Replace("&lt;", "<").Replace("&gt;", ">").Replace("&amp;", "&")
                                    DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(1).Value = Ledger
                                Catch ex As Exception

                                End Try

                                Try
                                    DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(2).Value = Dspvchaccount(stockcounter)
                                Catch ex As Exception

                                End Try
                                Try
                                    DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(3).Value = typearray(stockcounter)
                                Catch ex As Exception

                                End Try
                                Try
                                    DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(4).Value = vchnumber(stockcounter)
                                Catch ex As Exception

                                End Try

                                Try
                                    DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(5).Value = dramtarray(stockcounter)
                                Catch ex As Exception

                                End Try
                                Try
                                    DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(6).Value = cramtarray(stockcounter)
                                Catch ex As Exception

                                End Try
                                Try
                                    DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(7).Value = Narration(stockcounter)
                                Catch ex As Exception

                                End Try
                            Next

                        Next
                    Catch ex As Exception
                        GlobalVariable1.EndProgressBar()
                    End Try
                Next

                ' GFName is the key that ListOfSheetNames uses below to pick the name of the
                ' output sheet.
                GlobalVariable1.GFName = "Ledger_Voucher"
                ' With no rows, no output sheet is added and the routine ends here.
                If DGV_LedVch_Summary.RowCount = 0 Then
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    GlobalVariable1.EndProgressBar()
                    MessageBox.Show("No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                Else

                    ' The output sheet is added after the active sheet and becomes the active
                    ' sheet, which every later ActiveSheet call relies on.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(System.Reflection.Missing.Value, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                    Dim filename As String = GlobalVariable1.GFName
                    Try
                        ' SheetFileName is a member. If this rename succeeds, the sheet with this
                        ' name is deleted near the end of the method, after
                        ' PurchaseRegisterColumnarMacro has run.
                        SheetFileName = GlobalVariable1.ListOfSheetNames(filename)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
                    Catch ex As Exception

                    End Try
                    Try
                        GlobalVariable1.Delimiters()
                    Catch ex As Exception

                    End Try
                    Dim j As Integer = 0
                    For j = 0 To DGV_LedVch_Summary.Columns.Count - 1
                        ' Row 1 gets the grid column header texts in grid order. For that reason,
                        ' the clipboard copy below leaves the headers out.
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1) = DGV_LedVch_Summary.Columns(j).HeaderText.ToString
                    Next

                    Dim copystring As String
                    Dim stockclipboard_apply As Object
                    stockclipboard_apply = Globals.ThisAddIn.Application.ActiveSheet
                    Dim CopyRange As Object = System.Reflection.Missing.Value
                    With stockclipboard_apply
                        .Range("A1", CopyRange).EntireRow.Font.Bold = True
                        DGV_LedVch_Summary.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                        DGV_LedVch_Summary.SelectAll()

                        ' With EnableWithoutHeaderText and every cell selected, the clipboard
                        ' content is the grid's rows as tab-separated Unicode text with one line
                        ' per row.
                        copystring = TryCast(DGV_LedVch_Summary.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                        Clipboard.SetText(copystring, TextDataFormat.UnicodeText)
                        ' The paste target starts at A2 because row 1 holds the headers. It ends
                        ' on row RowCount + 1, so 50 grid rows land in rows 2 to 51. The end
                        ' column is the one ConvertToLetter returns for the grid's column count.
                        .Range("A2:" & (GlobalVariable1.ConvertToLetter(DGV_LedVch_Summary.ColumnCount)) & DGV_LedVch_Summary.RowCount + 1, CopyRange).Select()
                        .Paste()

                        Clipboard.Clear()
                    End With
                    releaseObject1(stockclipboard_apply)
                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    With Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow
                        .VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                    End With
                    With Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow
                        .HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                    End With

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).entirerow.font.bold = True


                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                    'Column Width Format and Wrap
                    Dim c As Object
                    ' After AutoFit, any column wider than 80 is capped at 80 and set to wrap its
                    ' text. Narrower columns keep their fitted width.
                    For c = 0 To (Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1) Step 1
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, c + 1).entirecolumn.select()
                        If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                            Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, c + 1).entirecolumn.WrapText = True
                        End If


                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, c + 1).select()
                    Next
                End If

                GlobalVariable1.FreezeHeaderRow()

                If DGV_LedVch_Summary.RowCount = 0 Then
                    Try
                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
                        Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                        Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                    Catch ex As Exception

                    End Try
                Else
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
                    ' The CDate(' and ') text added during parsing is removed from every cell in
                    ' column A, which leaves the date text alone in each cell.
                    Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                    Try
                        GlobalVariable1.HormoniseColName()
                    Catch ex As Exception

                    End Try

                    Try
                        Globals.ThisAddIn.Application.Range("A1").Select()
                        Globals.ThisAddIn.Application.Selection.AutoFilter()
                    Catch ex As Exception

                    End Try
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                        Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C2").Select()
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                        Globals.ThisAddIn.Application.ActiveSheet.Range("D2:F2").Select()
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                        Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select()
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    Catch ex As Exception

                    End Try
                    Try
                        ' The grid's eighth column lands in sheet column H and is deleted here.
                        ' After this, F and G hold the debit and credit amounts that the next step
                        ' formats.
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("H:H").EntireColumn.Delete()
                    Catch ex As Exception

                    End Try

                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").EntireColumn.Select()
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"

                    Catch ex As Exception

                    End Try
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                        Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    Catch ex As Exception

                    End Try

                    Try
                        ' Every row whose column D (voucher type) is blank is deleted.
                        ' SpecialCells throws when no blank cell is found, and the Catch treats
                        ' that as nothing to delete.
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("D").SpecialCells(Excel.XlCellType.xlCellTypeBlanks).EntireRow.Delete()
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    Catch ex As Exception

                    End Try
                    Try
                        ' test_Db.XML is the fallback file loaded when a reply fails to parse
                        ' directly. It is deleted here so the next run does not find an old copy.
                        If IO.File.Exists(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT" & "\test_Db.XML") Then
                            IO.File.Delete(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT" & "\test_Db.XML")
                        End If
                    Catch ex As Exception

                    End Try

                End If
                Try
                    GlobalVariable1.EndProgressBar()
                    TL_DeleteColumn()

                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                        ' Find looks for a header cell whose whole text is "Narration" in row 1
                        ' and selects it. The column given by REMOVEALPHA of that cell's address
                        ' is then deleted. If no such header exists, Find returns Nothing, .Select
                        ' throws, and no column is deleted.
                        Globals.ThisAddIn.Application.Selection.Find(What:="Narration", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
                        Dim RemoveColumnName As String = Globals.ThisAddIn.Application.Selection.Address
                        RemoveColumnName = GlobalVariable1.REMOVEALPHA(RemoveColumnName)
                        Globals.ThisAddIn.Application.ActiveSheet.Columns((RemoveColumnName + ":" + RemoveColumnName) & "").EntireColumn.Delete()

                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Catch ex As Exception

                    End Try

                Catch ex As Exception

                End Try

                Try
                    GlobalVariable1.HormoniseColName()
                Catch ex As Exception

                End Try

                Try
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                GlobalVariable1.EndProgressBar()
            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Del_EmpCol()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                ' The VchNumber column, found by its exact header text in row 1, is set to the
                ' General number format. If the header is missing, only A1 is selected.
                Globals.ThisAddIn.Application.Selection.Find(What:="VchNumber", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
                Dim RemoveColumnName As String = Globals.ThisAddIn.Application.Selection.Address
                RemoveColumnName = GlobalVariable1.REMOVEALPHA(RemoveColumnName)
                Globals.ThisAddIn.Application.ActiveSheet.Columns((RemoveColumnName + ":" + RemoveColumnName) & "").Select()
                Globals.ThisAddIn.Application.Selection.NumberFormat = "General"

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            End Try
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' Alerts and screen updating stay off during the grouping step. The progress bar
                ' started here is ended at the end of this block.
                Globals.ThisAddIn.Application.ScreenUpdating = False
                GlobalVariable1.STartProgressBar()
                Dim TempSheetName As String = Globals.ThisAddIn.Application.ActiveSheet.Name
                Dim selectRange As String = ""
                Dim groupbyHeader As String = ""


                Try
                    ' A grouping query is built over every used column of the active sheet. Each
                    ' column is read with First and also listed in Group By, so rows equal in
                    ' every column collapse into one row. For a sheet S with headers Date and Amt,
                    ' the query is SELECT First([S$].[Date]) as [Date],First([S$].[Amt]) as [Amt]
                    ' FROM [S$] Group By [S$].[Date],[S$].[Amt].
                    For i As Object = 1 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
                        Dim FindColumnname As String = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value
                        Try
                            ' Dots in header names are written as "#" in the query. They are
                            ' changed back to dots in row 1 of the result sheet after the export.
                            FindColumnname = FindColumnname.Replace(".", "#")
                        Catch ex As Exception

                        End Try
                        selectRange += "First([" & TempSheetName & "$].[" & FindColumnname & "]) as [" & FindColumnname & "],"
                        groupbyHeader += "[" + TempSheetName + "$].[" + FindColumnname + "],"
                    Next
                    selectRange = selectRange.TrimEnd(",")
                    groupbyHeader = groupbyHeader.TrimEnd(",")
                Catch ex As Exception

                End Try

                GlobalVariable1.GFName = "LedVch_Extract"
                Dim qryString As String = "" + "SELECT " + selectRange + " FROM [" + TempSheetName + "$] Group By " + groupbyHeader

                ' The query is placed in GlobalVariable1.gREQryStr and the workbook path in
                ' GlobalVariable1.s before FrmResultsEarlyBinding is called. The rows it returns
                ' are then read from GlobalVariable1.cDs.Tables(0).
                GlobalVariable1.gREQryStr = qryString

                Dim NewSheetname As String = ""
                GlobalVariable1.s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                Dim obj_FrmNavigate As FrmNavigate = New FrmNavigate
                With obj_FrmNavigate


                    ' If FrmResultsEarlyBinding returns False, or the query returns no rows, the
                    ' method returns with the temporary sheet left in place. The macro and
                    ' NetAmount steps do not run in that case.
                    If GlobalVariable1.FrmResultsEarlyBinding() Then
                        If GlobalVariable1.cDs.Tables(0).Rows.Count = 0 Then
                            GlobalVariable1.EndProgressBar()
                            MessageBox.Show("No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        Else
                            Globals.ThisAddIn.Application.DisplayAlerts = False
                            Globals.ThisAddIn.Application.ScreenUpdating = False
                            ' LoadClassify runs before ExportToExcel. The sheet that is active
                            ' after the export is taken to be the grouped result.
                            .LoadClassify()
                            .ExportToExcel()
                            NewSheetname = Globals.ThisAddIn.Application.ActiveSheet.Name
                        End If
                    Else
                        GlobalVariable1.EndProgressBar()
                        Exit Sub
                    End If
                End With

                Try
                    ' The ungrouped sheet is deleted and the grouped result takes its name. That
                    ' keeps TempSheetName and SheetFileName pointing at the sheet that later steps
                    ' select and delete.
                    Globals.ThisAddIn.Application.Sheets(TempSheetName).Delete()
                    Globals.ThisAddIn.Application.Sheets(NewSheetname).Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Name = TempSheetName
                    Globals.ThisAddIn.Application.Columns("E:F").Select()
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.Rows("1:1").Select()
                    Try
                        ' Only row 1 is searched here, so a "#" that belongs to the data stays as
                        ' it is, while the header placeholders become dots again.
                        Globals.ThisAddIn.Application.Selection.Replace(What:="#", Replacement:=".", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Catch ex As Exception

                    End Try
                    Globals.ThisAddIn.Application.Range("A1").Select()

                Catch ex As Exception

                End Try
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                    Globals.ThisAddIn.Application.Selection.Find(What:="VchNumber", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
                    Dim RemoveColumnName As String = Globals.ThisAddIn.Application.Selection.Address
                    RemoveColumnName = GlobalVariable1.REMOVEALPHA(RemoveColumnName)
                    Globals.ThisAddIn.Application.ActiveSheet.Columns((RemoveColumnName + ":" + RemoveColumnName) & "").Select()
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "General"

                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                Catch ex As Exception
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                End Try

                GlobalVariable1.EndProgressBar()
            Catch ex As Exception

            End Try
            ' TmpSheetName records the grouped sheet so that the column moves below can select it
            ' again by name.
            Dim TmpSheetName As String = Globals.ThisAddIn.Application.ActiveSheet.Name
            Try
                Dim NewSheetname As String = Globals.ThisAddIn.Application.ActiveSheet.Name
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(NewSheetname).Sort.SortFields.Clear()
                ' Rows are sorted ascending on the first, fourth and fifth columns, in that order
                ' of priority. Row 1 is kept out of the sort as the header.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(NewSheetname).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("A2:A1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(NewSheetname).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("D2:D1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(NewSheetname).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("E2:E1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)

                With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(NewSheetname).Sort
                    .SetRange(Globals.ThisAddIn.Application.Range("A1:XFD1048576"))
                    .Header = Excel.XlYesNoGuess.xlYes
                    .MatchCase = False
                    .Orientation = Excel.Constants.xlBoth
                    .SortMethod = Excel.XlSortMethod.xlPinYin
                    .Apply()
                End With

                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception

                End Try
                Try
                    ' Columns D to G are cut and inserted before C, which moves the old C to the
                    ' right of them. The order A B C D E F G becomes A B D E F G C.
                    Globals.ThisAddIn.Application.Columns("D:G").Select()
                    Globals.ThisAddIn.Application.Selection.Cut()
                    Globals.ThisAddIn.Application.Columns("C:C").Select()
                    Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight)
                    Globals.ThisAddIn.Application.Range("A2").Select()
                Catch ex As Exception

                End Try

            Catch ex As Exception

            End Try


            'Purchase Register Macro Logic Start

            Try
                Dim CellFindAddr As String = Nothing

                ' The grouped sheet is selected again by name, and its "Narration" column, if
                ' present, is deleted using the same header search as before.
                Globals.ThisAddIn.Application.Sheets("" & TmpSheetName & "").Select()


                Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                Globals.ThisAddIn.Application.Selection.Find(What:="Narration", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
                CellFindAddr = Globals.ThisAddIn.Application.Selection.Address
                CellFindAddr = GlobalVariable1.REMOVEALPHA(CellFindAddr)
                Globals.ThisAddIn.Application.ActiveSheet.Columns((CellFindAddr + ":" + CellFindAddr) & "").EntireColumn.Delete()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.Columns("H:H").Select()
            ' Column H and every column that follows it without a gap to the right are deleted, so
            ' the sheet ends at column G.
            Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
            Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlToLeft)
            ' Column G is cut and inserted before C, which places it third and shifts the old C to
            ' F onward one place to the right.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("G:G").Select()
            Globals.ThisAddIn.Application.Selection.Cut()
            Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Select()
            Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.Selection.AutoFilter()

            Globals.ThisAddIn.Application.Columns.AutoFit()

            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
            GlobalVariable1.EndProgressBar()
        Catch ex As Exception

        End Try


        Try
            ' c is the UsedRange row count. It matches the last data row only while the used range
            ' starts on row 1.
            Dim c As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count


            Globals.ThisAddIn.Application.ActiveSheet.Range("H1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "NetAmount"
            Globals.ThisAddIn.Application.ActiveSheet.Range("H2").Select()
            ' In R1C1 form, the formula subtracts the cell one column to the left from the cell
            ' two columns to the left, that is F minus G on the same row. With F2 = 1000 and G2 =
            ' 250, H2 shows 750.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=RC[-2]-RC[-1]"
            Globals.ThisAddIn.Application.ActiveSheet.Range("H2").Select()
            Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("H2:H" & c))
            Globals.ThisAddIn.Application.ActiveSheet.Range("H2:H" & c).Select()
            ' The filled formulas are copied and pasted back as values, so NetAmount holds plain
            ' numbers that no longer depend on F and G when later steps move or delete those
            ' columns.
            Globals.ThisAddIn.Application.Selection.Copy()
            Globals.ThisAddIn.Application.ActiveSheet.Range("H2").Select()
            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
            Globals.ThisAddIn.Application.CutCopyMode = False

            Globals.ThisAddIn.Application.ActiveSheet.Columns("H:H").EntireColumn.AutoFit()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' Range.AutoFilter with no arguments toggles the filter, so the two calls leave row 1
            ' with the same filter on/off state it had before them.
            Globals.ThisAddIn.Application.Selection.AutoFilter()
            Globals.ThisAddIn.Application.Selection.AutoFilter()

        Catch ex As Exception

        End Try

        'Logic Enf
        Try
            ' Any error in PurchaseRegisterColumnarMacro is swallowed, and the cleanup below still
            ' runs.
            PurchaseRegisterColumnarMacro()
        Catch ex As Exception

        End Try

        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            ' The PSheetName and ResultShtName members are not set in this method, so they must
            ' already name existing sheets when this runs. Otherwise the first failing call skips
            ' the rest of this cleanup. SheetFileName names the grouped sheet renamed earlier.
            Globals.ThisAddIn.Application.Sheets("" & PSheetName & "").Delete
            Globals.ThisAddIn.Application.Sheets("" & SheetFileName & "").Delete
            Globals.ThisAddIn.Application.Sheets("" & ResultShtName & "").Select()
            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Select()
            ' Every column from E to the last filled column to its right, without a gap, on the
            ' result sheet gets the Comma style.
            Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
            Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        Catch ex As Exception

        End Try



    End Sub


End Class
