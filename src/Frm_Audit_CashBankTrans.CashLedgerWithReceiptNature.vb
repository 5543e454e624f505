' For each ledger ticked in Chk_SelectLedger, this builds an XML export request for that ledger's
' vouchers, fetches the reply through Response_TallyRequest, repairs accented letters, cleans the
' text and parses its VOUCHER nodes. Vouchers whose VOUCHERTYPENAME is anything other than
' "Payment" are skipped. Each ledger entry of the remaining vouchers becomes one row of
' DGV_CashDetails: negative amounts go to grid column 4 and all other amounts to column 5. The
' grid is only cleared at the start, so rows from every selected ledger end up together. They are
' copied through the clipboard onto a new worksheet, formatted, and then filtered so that rows
' with a blank column E are deleted and column F is dropped.
Imports System.IO
Imports System.Xml
Imports System.Reflection
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Text.RegularExpressions
Imports System.Runtime.InteropServices
Imports Newtonsoft.Json
Imports WINCER_PF.processThread
Imports Mixpanel

Partial Public Class Frm_Audit_CashBankTrans
    Inherits Form

    ''' <summary>
    ''' Takes no arguments. It reads the checked ledger names, the two radio buttons and shared
    ''' values such as gReMinVal, gReMaxVal, pfFolderPath and GlobalVariable1.GFName. It also reuses
    ''' the form field Ledger as working storage for each name.
    ''' </summary>
    Private Sub CashLedgerWithReceiptNature()
        ' Screen updating and alerts are turned off so that the many Select, Paste and Delete
        ' calls below neither redraw nor raise Excel prompts. Both are set back to True in the
        ' outer Catch block.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' A data-bound DataGridView throws when Rows.Clear is called on it, so the binding is
        ' removed first. This is the only place the grid is emptied, so rows from every selected
        ' ledger collect in it for the one sheet.
        DGV_CashDetails.DataSource = Nothing
        DGV_CashDetails.Rows.Clear()
        Dim usedRowCount As Integer
        Try
            GlobalVariable1.StartProgressBar1()
            Dim xmlstr1 As String = Nothing
            GlobalVariable1.RequestXML = Nothing
            For Each Item In Chk_SelectLedger.CheckedItems
                Ledger = Item.ToString
                ' Each check below runs in turn, so every listed character found is replaced.
                If Ledger.Contains("&") = True Then
                    Try
                        ' Ledger goes into the request as element text, where a bare "&" makes the
                        ' XML malformed; "&amp;" keeps it literal.
                        Ledger = Ledger.Replace("&", "&amp;")
                    Catch ex As Exception

                    End Try
                End If
                ' "<" is escaped after the "&" pass, so its own ampersand survives. Reversing the
                ' order would give "&amp;lt;". For example, "A<B" is sent as "A&lt;B".
                Ledger = Ledger.Replace("<", "&lt;")
                If Ledger.Contains(Chr(34)) = True Then
                    Try
                        ' Quotes are removed rather than escaped because the name is wrapped in
                        ' Chr(34) inside CHILDOF. A quote in the name would close that quoted
                        ' string early. For example, a name with quotes around Main is sent as
                        ' Main with the quotes removed.
                        Ledger = Ledger.Replace(Chr(34), "")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Â") = True Then
                    Try
                        ' Accented letters are sent as decimal character references, so Â becomes
                        ' &#194;. The same entity text is tested again after the response arrives.
                        Ledger = Ledger.Replace("Â", "&#194;")
                    Catch ex As Exception

                    End Try
                End If
                ' Every accented-letter pass runs after the "&" escape, so the "&" of an inserted
                ' reference such as "&#264;" is not turned into "&amp;". Each Replace changes all
                ' occurrences, so "ĈĈ" becomes "&#264;&#264;".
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
                If Ledger.Contains("Ĝ") = True Then 'Ĝ 284 & #2 8 4; 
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
                ' Lower-case letters get their own passes with their own reference numbers. A name
                ' can hold several different letters, and each one is encoded independently.
                If Ledger.Contains("â") = True Then
                    Try
                        Ledger = Ledger.Replace("â", "&#226;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("ĉ") = True Then 'ĉ 265 & #2 6 5; 
                    Try
                        Ledger = Ledger.Replace("ĉ", "&#265;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("ê") = True Then 'ê 234 & #2 3 4; 
                    Try
                        Ledger = Ledger.Replace("ê", "&#234;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("ĝ") = True Then 'ĝ 285 & #2 8 5; 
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
                If Ledger.Contains("ẑ") = True Then
                    Try
                        Ledger = Ledger.Replace("ẑ", "&#7825;")
                    Catch ex As Exception

                    End Try
                Else
                    Ledger = Ledger
                End If

                ' An exception from the request building or from Response_TallyRequest that is not
                ' caught by a nested block lands in the handler below. That handler ends the whole
                ' method, so the remaining ledgers are not processed.
                Try
                    If Rb_TallyGateway.Checked = True Then
                        ' Asks for a collection of VOUCHERS:LEDGER objects whose parent is the
                        ' quoted ledger name. The range runs from 1 April of gReMinVal to 31 March
                        ' of gReMaxVal. For example, 2022 and 2023 give "01/04/2022" to
                        ' "31/03/2023", with the quotes kept inside the date elements. FETCH lists
                        ' the voucher fields that the parser below reads, among others.
                        GlobalVariable1.RequestXML = "<ENVELOPE>" & _
                                                 "<HEADER>" & _
                                                 "<VERSION>1</VERSION>" & _
                                                 "<TALLYREQUEST>Export</TALLYREQUEST>" & _
                                                 "<TYPE>Collection</TYPE>" & _
                                                 "<ID>Vouchers of Party</ID>" & _
                                                 "</HEADER>" & _
                                                 "<BODY>" & _
                                                 "<DESC>" & _
                                                 "<STATICVARIABLES><EXPLODEFLAG>Yes</EXPLODEFLAG>" & _
                                                 "<SVEXPORTFORMAT>" & "$$SysName:XML" & "</SVEXPORTFORMAT>" & _
                                                 "<SVFROMDATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Chr(34) & "01/04/" & gReMinVal & Chr(34) & "</SVFROMDATE>" & _
                                                 "<SVTODATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Chr(34) & "31/03/" & gReMaxVal & Chr(34) & "</SVTODATE>" & _
                                                 "</STATICVARIABLES>" & _
                                                 "<TDL>" & _
                                                 "<TDLMESSAGE>" & _
                                                 "<COLLECTION NAME=" & Chr(34) & "Vouchers of Party" & Chr(34) & " ISMODIFY=" & Chr(34) & "No" & Chr(34) & ">" & _
                                                 "<TYPE>VOUCHERS:LEDGER</TYPE>" & _
                                                 "<CHILDOF>" & Chr(34) & Ledger & Chr(34) & "</CHILDOF>" & _
                                                 "<FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH>" & _
                                                 "</COLLECTION>" & _
                                                 "</TDLMESSAGE>" & _
                                                 "</TDL>" & _
                                                 "</DESC>" & _
                                                 "</BODY>" & _
                                                 "</ENVELOPE>"
                    ElseIf Rb_Custom.Checked = True Then
                        ' Builds the same envelope text as the branch above. Whichever radio
                        ' button is checked, the request sent for the ledger is the same.
                        GlobalVariable1.RequestXML = "<ENVELOPE>" & _
                                                    "<HEADER>" & _
                                                    "<VERSION>1</VERSION>" & _
                                                    "<TALLYREQUEST>Export</TALLYREQUEST>" & _
                                                    "<TYPE>Collection</TYPE>" & _
                                                    "<ID>Vouchers of Party</ID>" & _
                                                    "</HEADER>" & _
                                                    "<BODY>" & _
                                                    "<DESC>" & _
                                                    "<STATICVARIABLES><EXPLODEFLAG>Yes</EXPLODEFLAG>" & _
                                                    "<SVEXPORTFORMAT>" & "$$SysName:XML" & "</SVEXPORTFORMAT>" & _
                                                    "<SVFROMDATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Chr(34) & "01/04/" & gReMinVal & Chr(34) & "</SVFROMDATE>" & _
                                                    "<SVTODATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Chr(34) & "31/03/" & gReMaxVal & Chr(34) & "</SVTODATE>" & _
                                                    "</STATICVARIABLES>" & _
                                                    "<TDL>" & _
                                                    "<TDLMESSAGE>" & _
                                                    "<COLLECTION NAME=" & Chr(34) & "Vouchers of Party" & Chr(34) & " ISMODIFY=" & Chr(34) & "No" & Chr(34) & ">" & _
                                                    "<TYPE>VOUCHERS:LEDGER</TYPE>" & _
                                                    "<CHILDOF>" & Chr(34) & Ledger & Chr(34) & "</CHILDOF>" & _
                                                    "<FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH>" & _
                                                    "</COLLECTION>" & _
                                                    "</TDLMESSAGE>" & _
                                                    "</TDL>" & _
                                                    "</DESC>" & _
                                                    "</BODY>" & _
                                                    "</ENVELOPE>"
                    End If

                    xmlstr1 = Nothing
                    ' Response_TallyRequest is called without arguments, right after RequestXML
                    ' has been set for this ledger. A Nothing result makes the Replace calls below
                    ' throw, but each throw is swallowed by its own Catch.
                    xmlstr1 = Response_TallyRequest()
                    Try
                        If Ledger.Contains("&#194;") = True Then
                            Try
                                xmlstr1 = xmlstr1.Replace("?", "Â")
                            Catch ex As Exception

                            End Try
                            Try
                                xmlstr1 = xmlstr1.Replace("�", "Â")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#264;") = True Then 'Ĉ 264 & #2 6 4 ; 
                            Try
                                xmlstr1 = xmlstr1.Replace("?", "Ĉ")
                            Catch ex As Exception

                            End Try
                            Try
                                xmlstr1 = xmlstr1.Replace("�", "Ĉ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#202;") = True Then 'Ê 202 & #2 0 2 ; 
                            Try
                                xmlstr1 = xmlstr1.Replace("?", "Ê")
                            Catch ex As Exception

                            End Try
                            Try
                                xmlstr1 = xmlstr1.Replace("�", "Ê")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#284;") = True Then 'Ĝ 284 & #2 8 4 ; 
                            Try
                                xmlstr1 = xmlstr1.Replace("?", "Ĝ")
                            Catch ex As Exception

                            End Try
                            Try
                                xmlstr1 = xmlstr1.Replace("�", "Ĝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#292;") = True Then 'Ĥ 292 & #2 9 2 ; 
                            Try
                                xmlstr1 = xmlstr1.Replace("?", "Ĥ")
                            Catch ex As Exception

                            End Try
                            Try
                                xmlstr1 = xmlstr1.Replace("�", "Ĥ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#206;") = True Then 'Î 206 & #2 0 6 ; 
                            Try
                                xmlstr1 = xmlstr1.Replace("?", "Î")
                            Catch ex As Exception

                            End Try
                            Try
                                xmlstr1 = xmlstr1.Replace("�", "Î")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#308;") = True Then 'Ĵ 308 & #3 0 8 ; 
                            Try
                                xmlstr1 = xmlstr1.Replace("?", "Ĵ")
                            Catch ex As Exception

                            End Try
                            Try
                                xmlstr1 = xmlstr1.Replace("�", "Ĵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#212;") = True Then 'Ô 212 & #2 1 2; 
                            Try
                                xmlstr1 = xmlstr1.Replace("?", "Ô")
                            Catch ex As Exception

                            End Try
                            Try
                                xmlstr1 = xmlstr1.Replace("�", "Ô")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#348;") = True Then 'Ŝ 348 &# 3 4 8 ; 
                            Try
                                xmlstr1 = xmlstr1.Replace("?", "Ŝ")
                            Catch ex As Exception

                            End Try
                            Try
                                xmlstr1 = xmlstr1.Replace("�", "Ŝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#219;") = True Then 'Û 219 & #2 1 9 ; 
                            Try
                                xmlstr1 = xmlstr1.Replace("?", "Û")
                            Catch ex As Exception

                            End Try
                            Try
                                xmlstr1 = xmlstr1.Replace("�", "Û")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#372;") = True Then 'Ŵ 372 & #3 7 2 ; 
                            Try
                                xmlstr1 = xmlstr1.Replace("?", "Ŵ")
                            Catch ex As Exception

                            End Try
                            Try
                                xmlstr1 = xmlstr1.Replace("�", "Ŵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#374;") = True Then 'Ŷ 374 & #3 7 4 ; 
                            Try
                                xmlstr1 = xmlstr1.Replace("?", "Ŷ")
                            Catch ex As Exception

                            End Try
                            Try
                                xmlstr1 = xmlstr1.Replace("�", "Ŷ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#7824;") = True Then 'Ẑ 7,824 & #7 8 2 4 ; 
                            Try
                                xmlstr1 = xmlstr1.Replace("?", "Ẑ")
                            Catch ex As Exception

                            End Try
                            Try
                                xmlstr1 = xmlstr1.Replace("�", "Ẑ")
                            Catch ex As Exception

                            End Try

                        ElseIf Ledger.Contains("&#226;") = True Then 'â 226, & #2 2 6 ; 
                            Try
                                xmlstr1 = xmlstr1.Replace("?", "â")
                            Catch ex As Exception

                            End Try
                            Try
                                xmlstr1 = xmlstr1.Replace("�", "â")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#265;") = True Then 'ĉ 265 & #2 6 5 ; 
                            Try
                                xmlstr1 = xmlstr1.Replace("?", "ĉ")
                            Catch ex As Exception

                            End Try
                            Try
                                xmlstr1 = xmlstr1.Replace("�", "ĉ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#234;") = True Then 'ê 234 & #2 3 4 ; 
                            Try
                                xmlstr1 = xmlstr1.Replace("?", "ê")
                            Catch ex As Exception

                            End Try
                            Try
                                xmlstr1 = xmlstr1.Replace("�", "ê")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#285;") = True Then 'ĝ 285 & #2 8 5 ; 
                            Try
                                xmlstr1 = xmlstr1.Replace("?", "ĝ")
                            Catch ex As Exception

                            End Try
                            Try
                                xmlstr1 = xmlstr1.Replace("�", "ĝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#293;") = True Then 'ĥ 293 & #2 9 3 ; 
                            Try
                                xmlstr1 = xmlstr1.Replace("?", "ĥ")
                            Catch ex As Exception

                            End Try
                            Try
                                xmlstr1 = xmlstr1.Replace("�", "ĥ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#238;") = True Then 'î 238 & #2 3 8 ; 
                            Try
                                xmlstr1 = xmlstr1.Replace("?", "î")
                            Catch ex As Exception

                            End Try
                            Try
                                xmlstr1 = xmlstr1.Replace("�", "î")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#309;") = True Then 'ĵ 309 & #3 0 9 ; 
                            Try
                                xmlstr1 = xmlstr1.Replace("?", "ĵ")
                            Catch ex As Exception

                            End Try
                            Try
                                xmlstr1 = xmlstr1.Replace("�", "ĵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#244;") = True Then 'ô 244 & #2 4 4 ; 
                            Try
                                xmlstr1 = xmlstr1.Replace("?", "ô")
                            Catch ex As Exception

                            End Try
                            Try
                                xmlstr1 = xmlstr1.Replace("�", "ô")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#349;") = True Then 'ŝ 349 & #3 4 9 ; 
                            Try
                                xmlstr1 = xmlstr1.Replace("?", "ŝ")
                            Catch ex As Exception

                            End Try
                            Try
                                xmlstr1 = xmlstr1.Replace("�", "ŝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#251;") = True Then 'û 251 & #2 5 1 ; 
                            Try
                                xmlstr1 = xmlstr1.Replace("?", "û")
                            Catch ex As Exception

                            End Try
                            Try
                                xmlstr1 = xmlstr1.Replace("�", "û")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#373;") = True Then 'ŵ 373 & # 3 7 3 ; 
                            Try
                                xmlstr1 = xmlstr1.Replace("?", "ŵ")
                            Catch ex As Exception

                            End Try
                            Try
                                xmlstr1 = xmlstr1.Replace("�", "ŵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#375;") = True Then 'ŷ 375 & #3 7 5 ; 
                            Try
                                xmlstr1 = xmlstr1.Replace("?", "ŷ")
                            Catch ex As Exception

                            End Try
                            Try
                                xmlstr1 = xmlstr1.Replace("�", "ŷ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#7825;") = True Then 'ẑ 7,825 & #7 8 2 5 ; 
                            Try
                                xmlstr1 = xmlstr1.Replace("?", "ẑ")
                            Catch ex As Exception

                            End Try
                            Try
                                xmlstr1 = xmlstr1.Replace("�", "ẑ")
                            Catch ex As Exception

                            End Try
                        Else
                            ' When the name held none of the listed references, every "?" in the
                            ' entire reply is deleted, including any in narrations, numbers and
                            ' other ledger names.
                            Try
                                xmlstr1 = xmlstr1.Replace("?", "")
                            Catch ex As Exception

                            End Try
                        End If
                    Catch ex As Exception

                    End Try
                    Try
                        ' Errors from HttpReplace are swallowed here, so they cannot reach the
                        ' connection-error handler and end the run.
                        HttpReplace()
                    Catch ex As Exception

                    End Try
                Catch exd As Exception
                    ' Connection failure path. The progress bar closes, screen updating returns
                    ' and the method exits. No sheet is created, and EmpRow and the filtering at
                    ' the end are skipped.
                    GlobalVariable1.EndProgressBar()
                    MessageBox.Show("Error in Tally Connection: " + exd.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try
                Try
                    HttpReplace()
                Catch ex3 As Exception

                End Try
                GlobalVariable1.EndProgressBar()
                ' Ledger still holds the encoded form at this point, so a name such as "A & B" is
                ' shown as "A &amp; B".
                Call WINCER_PF.processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")
                ' In VB a string compared "= Nothing" is also true for "". An empty response
                ' therefore skips this ledger, and the run goes on with the next one.
                If xmlstr1 = Nothing Then
                    GlobalVariable1.EndProgressBar()
                    Continue For
                End If

                Try
                    Dim input As String = xmlstr1
                    ' Encoded line breaks and &quot; entities are dropped from the raw text before
                    ' parsing. "A&#13;&#10;B" reads as "AB", and quotes vanish from names and
                    ' narrations.
                    Dim regex As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    Dim output As String = regex.Replace(input, "")
                    xmlstr1 = output
                Catch ex As Exception

                End Try
                Try
                    ' Chr(5) is a control character that XML 1.0 does not allow, so
                    ' XmlDocument.Load would reject the text. Turning it into a space keeps the
                    ' parse possible.
                    xmlstr1 = xmlstr1.Replace(Chr(5), " ")
                Catch ex As Exception

                End Try
                Try
                    Dim xmldoc As New XmlDocument()
                    Try
                        ' Parsing from the string is tried first. If it fails, GetNewXMLFile
                        ' receives the text and the document is read from test_Db.XML under
                        ' pfFolderPath. That file is deleted near the end of a run that reaches
                        ' sheet output. If this second load also fails, the Catch at the end of
                        ' this block drops the whole ledger without a message.
                        xmldoc.Load(New StringReader(xmlstr1))
                    Catch ex As Exception
                        GetNewXMLFile(xmlstr1)
                        xmldoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                    End Try

                    Dim xmlnode As XmlNodeList
                    ' This is an absolute XPath, so only VOUCHER elements sitting exactly under
                    ' ENVELOPE/BODY/DATA/COLLECTION are read. Any other layout gives an empty
                    ' list, and the ledger adds no rows.
                    xmlnode = xmldoc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")

                    For Each xNode As XmlNode In xmlnode
                        Dim xNode_date As String = ""
                        Dim xNode_Vch_Type As String = ""
                        Dim xNode_Vch_Num As String = ""
                        Dim Get_date As String = Nothing
                        ' The three fields start as "". A missing DATE or VOUCHERTYPENAME makes
                        ' SelectSingleNode return Nothing, and reading InnerText then throws past
                        ' the Payment test. Such a voucher therefore still produces rows, with
                        ' blank fields.
                        Try
                            xNode_date = xNode.SelectSingleNode("DATE").InnerText
                            xNode_Vch_Type = xNode.SelectSingleNode("VOUCHERTYPENAME").InnerText
                            Try
                                ' Continue For here moves on to the next voucher. Any type text
                                ' other than exactly "Payment" means the voucher produces no rows.
                                If xNode_Vch_Type <> "Payment" Then Continue For
                            Catch ex As Exception

                            End Try
                            xNode_Vch_Num = xNode.SelectSingleNode("VOUCHERNUMBER").InnerText
                        Catch ex As Exception

                        End Try
                        Try
                            If Not (xNode_date) Is Nothing AndAlso xNode_date <> "" Then
                                ' DATE is read as YYYYMMDD. For example, "20230415" yields
                                ' "15/04/2023" for CDate, whose result is immediately overwritten.
                                ' The kept text is "15 " & getMonthName("04") & " 2023". The Catch
                                ' builds the same text, so a CDate failure changes nothing. A
                                ' value shorter than eight characters makes Substring throw inside
                                ' the Catch, which ends this ledger's remaining vouchers.
                                Get_date = CDate(xNode_date.Substring(6, 2) & "/" & xNode_date.Substring(4, 2) & "/" & xNode_date.Substring(0, 4))
                                Get_date = xNode_date.Substring(6, 2) & " " & getMonthName(xNode_date.Substring(4, 2)) & " " & xNode_date.Substring(0, 4)
                            End If
                        Catch ex As Exception
                            Get_date = xNode_date.Substring(6, 2) & " " & getMonthName(xNode_date.Substring(4, 2)) & " " & xNode_date.Substring(0, 4)
                        End Try
                        Try
                            DGV_CashDetails.Refresh()
                            ' Fixes the grid at six columns before each row is added: 0 date, 1
                            ' ledger name, 2 voucher type, 3 voucher number, 4 amount that had a
                            ' minus sign, 5 other amount. Their header texts later become sheet
                            ' row 1, columns A to F.
                            DGV_CashDetails.ColumnCount = 6
                        Catch ex As Exception
                        End Try
                        ' The voucher's first row is added before any entry is read. The first
                        ' ledger entry found in any of the three lists below fills in its name and
                        ' amount.
                        DGV_CashDetails.Rows.Add()
                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(0).Value = Get_date
                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(2).Value = xNode_Vch_Type
                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(3).Value = xNode_Vch_Num
                        ' Counter is shared by all three entry lists. Entry zero fills the
                        ' existing row, and every later entry adds a new row that repeats the
                        ' date, type and number. For example, two LEDGERENTRIES plus one
                        ' ALLLEDGERENTRIES give three rows. A voucher with no entries keeps one
                        ' row holding only date, type and number.
                        Dim Counter As Integer = 0
                        Dim xmlNodeChild1 As XmlNodeList = xNode.SelectNodes("LEDGERENTRIES.LIST")

                        For Each xmlNode1 As XmlNode In xmlNodeChild1
                            If Counter = 0 Then
                                Dim Ledname1 As String = ""
                                Dim Amt1 As String = ""
                                ' If LEDGERNAME or AMOUNT is missing, both stay "" or keep
                                ' whatever was read before the throw. An empty amount falls to the
                                ' non-minus branch and leaves column 5 blank.
                                Try
                                    Ledname1 = xmlNode1.SelectSingleNode("LEDGERNAME").InnerText
                                    Amt1 = xmlNode1.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try
                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(1).Value = Ledname1
                                ' A minus sign routes the amount to column 4 with "-" removed, so
                                ' "-1500.00" becomes "1500.00". With "=" present, only the text
                                ' after the first "=" is kept and "-₹ " is removed. For example,
                                ' "x = -₹ 400" leaves " 400". Stray spaces and symbols are
                                ' stripped by the cleanup after the ledger loop.
                                If Amt1.Contains("-") = True Then
                                    If Amt1.Contains("=") = True Then
                                        Dim Words1() As String = Amt1.Split(New Char() {"="c})
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = Words1(1).Replace("-₹ ", "")
                                    Else
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = Amt1.Replace("-", "")
                                    End If
                                Else
                                    If Amt1.Contains("=") = True Then
                                        Dim Words1() As String = Amt1.Split(New Char() {"="c})
                                        ' The removed text needs a space on each side of the rupee
                                        ' sign. For example, "x = ₹ 400" splits to " ₹ 400", which
                                        ' becomes "400".
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = Words1(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = (Amt1)
                                    End If
                                End If
                            Else
                                ' Every entry after the first gets its own new row, so one voucher
                                ' spreads across as many rows as it has entries.
                                Try
                                    DGV_CashDetails.Refresh()
                                    DGV_CashDetails.ColumnCount = 6
                                Catch ex As Exception
                                End Try
                                DGV_CashDetails.Rows.Add()

                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(0).Value = Get_date
                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(2).Value = xNode_Vch_Type
                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(3).Value = xNode_Vch_Num

                                Dim Ledname2 As String = ""
                                Dim Amt2 As String = ""
                                Try
                                    Ledname2 = xmlNode1.SelectSingleNode("LEDGERNAME").InnerText
                                    Amt2 = xmlNode1.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try
                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(1).Value = Ledname2
                                If Amt2.Contains("-") = True Then
                                    If Amt2.Contains("=") = True Then
                                        Dim Words1() As String = Amt2.Split(New Char() {"="c})
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = Words1(1).Replace("-₹ ", "")
                                    Else
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = Amt2.Replace("-", "")
                                    End If
                                Else
                                    If Amt2.Contains("=") = True Then
                                        Dim Words1() As String = Amt2.Split(New Char() {"="c})
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = Words1(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = (Amt2)
                                    End If
                                End If
                            End If
                            Counter = Counter + 1
                        Next
                        Try
                            ' ALLLEDGERENTRIES.LIST entries are handled the same way and continue
                            ' the same Counter. An error here is swallowed, so rows already added
                            ' for this voucher stay in the grid.
                            Dim xmlNodeChild2 As XmlNodeList = xNode.SelectNodes("ALLLEDGERENTRIES.LIST")

                            For Each xmlNode2 As XmlNode In xmlNodeChild2

                                If Counter = 0 Then
                                    Dim Ledname3 As String = ""
                                    Dim Amt3 As String = ""
                                    Try
                                        Ledname3 = xmlNode2.SelectSingleNode("LEDGERNAME").InnerText
                                        Amt3 = xmlNode2.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(1).Value = Ledname3
                                    If Amt3.Contains("-") = True Then
                                        If Amt3.Contains("=") = True Then
                                            Dim Words1() As String = Amt3.Split(New Char() {"="c})
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = Words1(1).Replace("-₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = Amt3.Replace("-", "")
                                        End If
                                    Else
                                        If Amt3.Contains("=") = True Then
                                            Dim Words1() As String = Amt3.Split(New Char() {"="c})
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = Words1(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = (Amt3)
                                        End If
                                    End If
                                Else
                                    Try
                                        DGV_CashDetails.Refresh()
                                        DGV_CashDetails.ColumnCount = 6
                                    Catch ex As Exception
                                    End Try
                                    DGV_CashDetails.Rows.Add()
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(0).Value = Get_date
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(2).Value = xNode_Vch_Type
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(3).Value = xNode_Vch_Num

                                    Dim Ledname4 As String = ""
                                    Dim Amt4 As String = ""
                                    Try
                                        Ledname4 = xmlNode2.SelectSingleNode("LEDGERNAME").InnerText
                                        Amt4 = xmlNode2.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(1).Value = Ledname4
                                    If Amt4.Contains("-") = True Then
                                        If Amt4.Contains("=") = True Then
                                            Dim Words1() As String = Amt4.Split(New Char() {"="c})
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = Words1(1).Replace("-₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = Amt4.Replace("-", "")
                                        End If
                                    Else
                                        If Amt4.Contains("=") = True Then
                                            Dim Words1() As String = Amt4.Split(New Char() {"="c})
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = Words1(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = (Amt4)
                                        End If
                                    End If
                                End If
                                Counter = Counter + 1
                            Next
                        Catch ex As Exception

                        End Try
                        Try
                            ' Accounting allocations nested under inventory entries are read with
                            ' a path relative to the voucher. They follow the same row and amount
                            ' rules and the same Counter.
                            Dim xmlNodeChild3 As XmlNodeList = xNode.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")

                            For Each xmlNode3 As XmlNode In xmlNodeChild3

                                If Counter = 0 Then
                                    Dim Ledname5 As String = ""
                                    Dim Amt5 As String = ""
                                    Try
                                        Ledname5 = xmlNode3.SelectSingleNode("LEDGERNAME").InnerText
                                        Amt5 = xmlNode3.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(1).Value = Ledname5
                                    If Amt5.Contains("-") = True Then
                                        If Amt5.Contains("=") = True Then
                                            Dim Words1() As String = Amt5.Split(New Char() {"="c})
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = Words1(1).Replace("-₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = Amt5.Replace("-", "")
                                        End If
                                    Else
                                        If Amt5.Contains("=") = True Then
                                            Dim Words1() As String = Amt5.Split(New Char() {"="c})
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = Words1(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = (Amt5)
                                        End If
                                    End If
                                Else
                                    Try
                                        DGV_CashDetails.Refresh()
                                        DGV_CashDetails.ColumnCount = 6
                                    Catch ex As Exception
                                    End Try
                                    DGV_CashDetails.Rows.Add()
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(0).Value = Get_date
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(2).Value = xNode_Vch_Type
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(3).Value = xNode_Vch_Num

                                    Dim Ledname6 As String = ""
                                    Dim Amt6 As String = ""
                                    Try
                                        Ledname6 = xmlNode3.SelectSingleNode("LEDGERNAME").InnerText
                                        Amt6 = xmlNode3.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(1).Value = Ledname6
                                    If Amt6.Contains("-") = True Then
                                        If Amt6.Contains("=") = True Then
                                            Dim Words1() As String = Amt6.Split(New Char() {"="c})
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = Words1(1).Replace("-₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = Amt6.Replace("-", "")
                                        End If
                                    Else
                                        If Amt6.Contains("=") = True Then
                                            Dim Words1() As String = Amt6.Split(New Char() {"="c})
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = Words1(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = (Amt6)
                                        End If
                                    End If
                                End If
                                Counter = Counter + 1
                            Next
                        Catch ex As Exception

                        End Try

                    Next
                Catch ex As Exception

                End Try
            Next

            'remove minus 
            Try
                ' Runs once over all collected rows. Column 4 first loses "-", then every
                ' character other than a digit or "." is removed. For example, "₹ 1,250.00"
                ' becomes "1250.00". For Each walks the string as it was when the loop began, so
                ' reassigning amount inside does not disturb it. Each Replace drops all copies of
                ' the character at once.
                For i = 0 To DGV_CashDetails.Rows.Count - 1
                    If DGV_CashDetails.Rows(i).Cells(4).Value IsNot Nothing Then
                        DGV_CashDetails.Rows(i).Cells(4).Value = DGV_CashDetails.Rows(i).Cells(4).Value.ToString.Replace("-", "")
                        Dim amount As String = DGV_CashDetails.Rows(i).Cells(4).Value
                        ' An empty or Nothing amount skips the filter and is written back
                        ' unchanged.
                        If Not amount = Nothing Then
                            For Each _char In amount
                                If Not (_char = "." OrElse _char = "0" OrElse _char = "1" OrElse _char = "2" OrElse _char = "3" OrElse _char = "4" OrElse _char = "5" OrElse _char = "6" OrElse _char = "7" OrElse _char = "8" OrElse _char = "9") Then

                                    amount = amount.Replace(_char, String.Empty)

                                End If
                            Next
                        End If
                        DGV_CashDetails.Rows(i).Cells(4).Value = amount
                    End If
                    ' Column 5 goes through the same digit filter. Its "-" characters are removed
                    ' too, because "-" is not in the kept set.
                    If DGV_CashDetails.Rows(i).Cells(5).Value IsNot Nothing Then
                        Dim amount As String = DGV_CashDetails.Rows(i).Cells(5).Value
                        If Not amount = Nothing Then
                            For Each _char In amount
                                If Not (_char = "." OrElse _char = "0" OrElse _char = "1" OrElse _char = "2" OrElse _char = "3" OrElse _char = "4" OrElse _char = "5" OrElse _char = "6" OrElse _char = "7" OrElse _char = "8" OrElse _char = "9") Then

                                    amount = amount.Replace(_char, String.Empty)
                                End If
                            Next
                        End If
                        DGV_CashDetails.Rows(i).Cells(5).Value = amount
                    End If
                Next
            Catch ex As Exception

            End Try

            ' This alignment applies only to the form's grid; the sheet gets its own alignment
            ' below.
            DGV_CashDetails.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_CashDetails.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            ' With no rows at all, a sheet saying "No Records Found" is still produced. Exit Sub
            ' then skips EmpRow and the final filtering.
            If DGV_CashDetails.RowCount = 0 Then
                GlobalVariable1.EndProgressBar()
                Try
                    Dim oSheet As Object
                    ' Excel's Worksheets.Add activates the new sheet, so every ActiveSheet
                    ' reference from here on means the sheet just placed after the previously
                    ' active one.
                    oSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                    Dim _fileName1 As String = GlobalVariable1.GFName
                    Try
                        ' If the GFName lookup or the rename throws (for example, Excel refuses
                        ' names over 31 characters or names already in use), the sheet keeps its
                        ' default name.
                        SheetFileName = GlobalVariable1.ListOfSheetNames(_fileName1)
                        Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
                    Catch ex As Exception

                    End Try
                    ' A1:XFD1048576 is the full grid of a modern workbook. The Selection stays on
                    ' it, so the Bold setting two steps later applies to every cell, A1 included.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex2 As Exception

                End Try
                Exit Sub
            End If

            Dim oSheet1 As Object
            oSheet1 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim _fileName As String = GlobalVariable1.GFName
            Try
                ' Uses the same naming as the empty-result path, so both sheets are named "Vch_"
                ' plus the looked-up value.
                SheetFileName = GlobalVariable1.ListOfSheetNames(_fileName)
                Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
            Catch ex As Exception

            End Try

            Try
                GlobalVariable1.Delimiters()
            Catch ex2 As Exception

            End Try

            For icol As Integer = 0 To DGV_CashDetails.Columns.Count - 1
                ' Grid column icol maps to sheet column icol + 1, so the six headers fill A1 to
                ' F1.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, icol + 1).value = DGV_CashDetails.Columns(icol).HeaderText.ToString
            Next
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1", Type.Missing).EntireRow.Font.Bold = True

            ' The grid is copied as Unicode text without headers: tab-separated cells with one
            ' line per row. It is pasted at A3, which leaves row 2 empty. The blank-column-E
            ' filter at the end removes that empty row too.
            DGV_CashDetails.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            DGV_CashDetails.SelectAll()
            Dim dataObj As String = TryCast(DGV_CashDetails.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
            System.Windows.Forms.Clipboard.SetText(dataObj, TextDataFormat.UnicodeText)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A3").Select()
            ' Pasting tab-separated text into a worksheet splits it into columns, so grid column 4
            ' lands in E and column 5 in F.
            Globals.ThisAddIn.Application.ActiveSheet.Paste()

            Call releaseObject1(oSheet1)

            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            ' Selecting row 2 before FreezePanes freezes everything above it, which keeps header
            ' row 1 visible.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            ' The width is read through Selection, so each column is selected in turn. Any column
            ' wider than 80 is capped at 80 and set to wrap its text.
            For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select
            Next
            Try
                ' Column A is right-aligned here, which replaces the left alignment set earlier.
                ' Columns D, E and F follow.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight


                Globals.ThisAddIn.Application.Cells(1, 1).select
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select
                ' The Comma style gives columns E and F thousands separators and fixed decimals
                ' for the cleaned amount text.
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception
            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            GlobalVariable1.EndProgressBar()

            Try
                ' Removes the file written for the fallback parse. If the fallback never ran and
                ' the file is absent, nothing is deleted.
                If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") = True Then
                    IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try

            GlobalVariable1.FreezeHeaderRow()
            Try
                GlobalVariable1.HormoniseColName
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
        Catch ex As Exception
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try

        Try
            EmpRow()
        Catch ex As Exception

        End Try
        ' Measured after EmpRow. With the header in row 1, the UsedRange row count equals the last
        ' used row number.
        usedRowCount = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        Try
            ' Alerts are turned off again so the row and column deletions below run without Excel
            ' asking for confirmation.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' Filtering is switched on for the region around A1. Rows 2 to the last row are
            ' selected before any criterion is applied, so the header row is never part of the
            ' deletion.
            Globals.ThisAddIn.Application.Selection.AutoFilter()
            Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & usedRowCount & "").Select()
            ' Field 5 is column E, and criterion "=" shows only blanks. With the filter on,
            ' deleting the selected rows removes just the visible ones: the empty row 2 and every
            ' row whose amount went to F. For example, a row with E "1500.00" survives, while a
            ' row with only F "250.00" is deleted. ShowAllData then reveals the survivors, column
            ' F is removed and E1 is renamed "Amount".
            Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$F$" & usedRowCount & "").AutoFilter(Field:=5, Criteria1:="=")
            Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlUp)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.ActiveSheet.ShowAllData()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.ActiveSheet.Columns("F:F").Delete()
            Globals.ThisAddIn.Application.ActiveSheet.Range("E1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Amount"
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        Catch ex As Exception

        End Try
    End Sub
End Class
