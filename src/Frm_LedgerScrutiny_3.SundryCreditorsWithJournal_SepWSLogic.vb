' For every ledger name in Ary_SundryCreditorsLedgers, this builds an XML export request for that
' ledger's vouchers, fetches the reply through Response_TallyRequest, and turns each Journal
' voucher in it into grid rows, one row per ledger entry. The grid DGV_DisplayExt is then pasted
' through the clipboard into a new worksheet named "SC_" plus the ledger, and that sheet is
' formatted. Ledger, RequestXML, the grid, the clipboard and the active Excel sheet are shared
' across these steps. Each ledger must therefore be escaped, requested, parsed, tabulated and
' pasted in that order before the next iteration overwrites them.
Imports System.Net.Http
Imports System.Xml
Imports System.Text.RegularExpressions
Imports System.IO
Imports Microsoft.Office.Interop


Partial Public Class Frm_LedgerScrutiny_3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes no arguments. It reads the ledger list, the two radio buttons and the two date pickers
    ''' from the form. Errors are mostly swallowed. A failed request shows a message and ends the
    ''' whole run. Any other unhandled error reaches the outermost Catch, which silently stops all
    ''' remaining ledgers.
    ''' </summary>
    Private Sub SundryCreditorsWithJournal_SepWSLogic()

        ' Screen updating is turned off because the code below selects ranges, rows and columns on
        ' the active sheet many times. Alerts are turned off so that Excel prompts do not stop the
        ' run.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        ' The DataSource is cleared before Rows.Clear because a data-bound DataGridView rejects
        ' direct row changes. From here on the grid is unbound and filled row by row.
        DGV_DisplayExt.DataSource = Nothing
        DGV_DisplayExt.Rows.Clear()
        Dim strResponse As String

        Try
            ' The progress bar started here is closed by EndProgressBar. That call is made at
            ' several later points, including before each skipped ledger, on the connection-error
            ' path and after each sheet is built.
            GlobalVariable1.StartProgressBar1()
            strResponse = Nothing

            ' RequestXML is reset only once, before the loop. Each ledger's request overwrites it
            ' when either radio button is checked.
            RequestXML = Nothing

            ' Each element is turned into text with ToString and stored in Ledger. Ledger is not
            ' declared in this method, so every iteration replaces the previous ledger's value.
            For Each val As Object In Ary_SundryCreditorsLedgers

                ' Ledger keeps the escaped form from here on. The request, the processThread
                ' message and the response patching all use it, and the sheet name built later
                ' undoes only the &amp; escape.
                Ledger = val.ToString()


                ' Ledger is spliced straight into the request XML, so characters that would break
                ' it are rewritten first. Each check below runs in turn, so every listed character
                ' found is handled.
                If Ledger.Contains("&") Then

                    Try
                        ' A bare & would make the request ill-formed XML, while &amp; keeps it
                        ' parseable.
                        Ledger = Ledger.Replace("&", "&amp;")
                    Catch ex As Exception

                    End Try

                End If
                ' Quotation marks are dropped rather than escaped. The name is placed between
                ' literal double quotes inside CHILDOF, and an embedded quote would end that
                ' quoted value early. The sheet name built later from Ledger therefore also lacks
                ' them.
                If Ledger.Contains("""") Then

                    Try
                        Ledger = Ledger.Replace("""", "")
                    Catch ex As Exception

                    End Try

                End If
                ' Example: "Âme" becomes "&#194;me", so the request carries the numeric reference
                ' instead of the raw letter.
                If Ledger.Contains("Â") Then

                    Try
                        ' From here on, accented capitals and lowercase letters are sent as
                        ' numeric character references rather than raw characters. The same order
                        ' is mirrored when the response is patched below.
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

                    ' This letter lies beyond the Latin-1 range, so its reference uses its full
                    ' code point, which is why the number is much larger than the others.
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

                    ' This Else pairs only with the last check and leaves Ledger unchanged. The
                    ' earlier checks have already run whatever its outcome.
                    Ledger = Ledger

                End If

                Try

                    ' With the gateway option the request carries no SVFROMDATE or SVTODATE, so
                    ' this code sets no period. It asks for the inline collection "Vouchers of
                    ' Party" with TYPE VOUCHERS:LEDGER, the ledger in CHILDOF and the fields
                    ' listed in FETCH. If neither button is checked, RequestXML keeps its previous
                    ' value.
                    If Rb_TallyGateway.Checked Then

                        RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>Vouchers of Party</ID></HEADER><BODY><DESC><STATICVARIABLES><EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No""><TYPE>VOUCHERS:LEDGER</TYPE><CHILDOF>""" & Ledger & """</CHILDOF><FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"

                    ElseIf Rb_Custom.Checked Then

                        ' The custom option adds both dates, taken from the two pickers. Each is
                        ' written day/month/year without zero padding and wrapped in double
                        ' quotes. For example, a picker set to the fifth day of the third month
                        ' gives "5/3/" followed by the four-digit year.
                        RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>Vouchers of Party</ID></HEADER><BODY><DESC><STATICVARIABLES><EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=""Date"">""" & Dtp_StartDate_Ext.Value.Day & "/" & Dtp_StartDate_Ext.Value.Month & "/" & Dtp_StartDate_Ext.Value.Year & """</SVFROMDATE><SVTODATE TYPE=""Date"">""" & Dtp_EndDate_Ext.Value.Day & "/" & Dtp_EndDate_Ext.Value.Month & "/" & Dtp_EndDate_Ext.Value.Year & """</SVTODATE></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No""><TYPE>VOUCHERS:LEDGER</TYPE><CHILDOF>""" & Ledger & """</CHILDOF><FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"

                    End If

                    strResponse = Nothing

                    ' The request is stored in RequestXML before Response_TallyRequest runs, and
                    ' that call takes no arguments. If the call throws, the Catch below reports a
                    ' connection error and ends the whole method.
                    strResponse = Response_TallyRequest()

                    Try
                        ' The ElseIf chain finds the first numeric reference that Ledger holds,
                        ' tested in the same order as the escaping above, and restores only that
                        ' one letter. Every "?" and every U+FFFD replacement character in the
                        ' whole response becomes that letter, not just those inside the name.
                        ' Example: Ledger "H&#244;tel" with a reply reading "H?tel" gives "Hôtel".
                        ' A name holding both Ê and ô gets every mark turned into Ê, because
                        ' &#202; is tested first.
                        If Ledger.Contains("&#194;") Then

                            Try
                                strResponse = strResponse.Replace("?", "Â")
                            Catch ex As Exception

                            End Try
                            Try
                                strResponse = strResponse.Replace("�", "Â")
                            Catch ex As Exception

                            End Try

                        ElseIf Ledger.Contains("&#264;") Then

                            Try
                                strResponse = strResponse.Replace("?", "Ĉ")
                            Catch ex As Exception

                            End Try
                            Try
                                strResponse = strResponse.Replace("�", "Ĉ")
                            Catch ex As Exception

                            End Try

                        ElseIf Ledger.Contains("&#202;") Then

                            Try
                                strResponse = strResponse.Replace("?", "Ê")
                            Catch ex As Exception

                            End Try
                            Try
                                strResponse = strResponse.Replace("�", "Ê")
                            Catch ex As Exception

                            End Try

                        ElseIf Ledger.Contains("&#284;") Then

                            Try
                                strResponse = strResponse.Replace("?", "Ĝ")
                            Catch ex As Exception

                            End Try
                            Try
                                strResponse = strResponse.Replace("�", "Ĝ")
                            Catch ex As Exception

                            End Try

                        ElseIf Ledger.Contains("&#292;") Then

                            Try
                                strResponse = strResponse.Replace("?", "Ĥ")
                            Catch ex As Exception

                            End Try
                            Try
                                strResponse = strResponse.Replace("�", "Ĥ")
                            Catch ex As Exception

                            End Try

                        ElseIf Ledger.Contains("&#206;") Then

                            Try
                                strResponse = strResponse.Replace("?", "Î")
                            Catch ex As Exception

                            End Try
                            Try
                                strResponse = strResponse.Replace("�", "Î")
                            Catch ex As Exception

                            End Try

                        ElseIf Ledger.Contains("&#308;") Then

                            Try
                                strResponse = strResponse.Replace("?", "Ĵ")
                            Catch ex As Exception

                            End Try
                            Try
                                strResponse = strResponse.Replace("�", "Ĵ")
                            Catch ex As Exception

                            End Try

                        ElseIf Ledger.Contains("&#212;") Then

                            Try
                                strResponse = strResponse.Replace("?", "Ô")
                            Catch ex As Exception

                            End Try
                            Try
                                strResponse = strResponse.Replace("�", "Ô")
                            Catch ex As Exception

                            End Try

                        ElseIf Ledger.Contains("&#348;") Then

                            Try
                                strResponse = strResponse.Replace("?", "Ŝ")
                            Catch ex As Exception

                            End Try
                            Try
                                strResponse = strResponse.Replace("�", "Ŝ")
                            Catch ex As Exception

                            End Try

                        ElseIf Ledger.Contains("&#219;") Then

                            Try
                                strResponse = strResponse.Replace("?", "Û")
                            Catch ex As Exception

                            End Try
                            Try
                                strResponse = strResponse.Replace("�", "Û")
                            Catch ex As Exception

                            End Try

                        ElseIf Ledger.Contains("&#372;") Then

                            Try
                                strResponse = strResponse.Replace("?", "Ŵ")
                            Catch ex As Exception

                            End Try
                            Try
                                strResponse = strResponse.Replace("�", "Ŵ")
                            Catch ex As Exception

                            End Try

                        ElseIf Ledger.Contains("&#374;") Then

                            Try
                                strResponse = strResponse.Replace("?", "Ŷ")
                            Catch ex As Exception

                            End Try
                            Try
                                strResponse = strResponse.Replace("�", "Ŷ")
                            Catch ex As Exception

                            End Try

                        ElseIf Ledger.Contains("&#7824;") Then

                            Try
                                strResponse = strResponse.Replace("?", "Ẑ")
                            Catch ex As Exception

                            End Try
                            Try
                                strResponse = strResponse.Replace("�", "Ẑ")
                            Catch ex As Exception

                            End Try

                        ElseIf Ledger.Contains("&#226;") Then

                            Try
                                strResponse = strResponse.Replace("?", "â")
                            Catch ex As Exception

                            End Try
                            Try
                                strResponse = strResponse.Replace("�", "â")
                            Catch ex As Exception

                            End Try

                        ElseIf Ledger.Contains("&#265;") Then

                            Try
                                strResponse = strResponse.Replace("?", "ĉ")
                            Catch ex As Exception

                            End Try
                            Try
                                strResponse = strResponse.Replace("�", "ĉ")
                            Catch ex As Exception

                            End Try

                        ElseIf Ledger.Contains("&#234;") Then

                            Try
                                strResponse = strResponse.Replace("?", "ê")
                            Catch ex As Exception

                            End Try
                            Try
                                strResponse = strResponse.Replace("�", "ê")
                            Catch ex As Exception

                            End Try

                        ElseIf Ledger.Contains("&#285;") Then

                            Try
                                strResponse = strResponse.Replace("?", "ĝ")
                            Catch ex As Exception

                            End Try
                            Try
                                strResponse = strResponse.Replace("�", "ĝ")
                            Catch ex As Exception

                            End Try

                        ElseIf Ledger.Contains("&#293;") Then

                            Try
                                strResponse = strResponse.Replace("?", "ĥ")
                            Catch ex As Exception

                            End Try
                            Try
                                strResponse = strResponse.Replace("�", "ĥ")
                            Catch ex As Exception

                            End Try

                        ElseIf Ledger.Contains("&#238;") Then

                            Try
                                strResponse = strResponse.Replace("?", "î")
                            Catch ex As Exception

                            End Try
                            Try
                                strResponse = strResponse.Replace("�", "î")
                            Catch ex As Exception

                            End Try

                        ElseIf Ledger.Contains("&#309;") Then

                            Try
                                strResponse = strResponse.Replace("?", "ĵ")
                            Catch ex As Exception

                            End Try
                            Try
                                strResponse = strResponse.Replace("�", "ĵ")
                            Catch ex As Exception

                            End Try

                        ElseIf Ledger.Contains("&#244;") Then

                            Try
                                strResponse = strResponse.Replace("?", "ô")
                            Catch ex As Exception

                            End Try
                            Try
                                strResponse = strResponse.Replace("�", "ô")
                            Catch ex As Exception

                            End Try

                        ElseIf Ledger.Contains("&#349;") Then

                            Try
                                strResponse = strResponse.Replace("?", "ŝ")
                            Catch ex As Exception

                            End Try
                            Try
                                strResponse = strResponse.Replace("�", "ŝ")
                            Catch ex As Exception

                            End Try

                        ElseIf Ledger.Contains("&#251;") Then

                            Try
                                strResponse = strResponse.Replace("?", "û")
                            Catch ex As Exception

                            End Try
                            Try
                                strResponse = strResponse.Replace("�", "û")
                            Catch ex As Exception

                            End Try

                        ElseIf Ledger.Contains("&#373;") Then

                            Try
                                strResponse = strResponse.Replace("?", "ŵ")
                            Catch ex As Exception

                            End Try
                            Try
                                strResponse = strResponse.Replace("�", "ŵ")
                            Catch ex As Exception

                            End Try

                        ElseIf Ledger.Contains("&#375;") Then

                            Try
                                strResponse = strResponse.Replace("?", "ŷ")
                            Catch ex As Exception

                            End Try
                            Try
                                strResponse = strResponse.Replace("�", "ŷ")
                            Catch ex As Exception

                            End Try

                        ElseIf Ledger.Contains("&#7825;") Then

                            Try
                                strResponse = strResponse.Replace("?", "ẑ")
                            Catch ex As Exception

                            End Try
                            Try
                                strResponse = strResponse.Replace("�", "ẑ")
                            Catch ex As Exception

                            End Try

                        Else
                            ' When the name holds no escaped letter, every question mark is
                            ' deleted from the response, including any that belong to real values.
                            ' If strResponse is Nothing, Replace throws, the surrounding Catch
                            ' leaves the value as Nothing, and the empty check further down then
                            ' skips this ledger.
                            strResponse = strResponse.Replace("?", "")

                        End If

                    Catch ex As Exception

                    End Try

                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try

                Catch ex As Exception
                    ' Any failure while building the request or fetching the reply lands here. The
                    ' progress bar is closed, the message is shown, screen updating is switched
                    ' back on and the method returns, so ledgers after this one are never
                    ' requested.
                    EndProgressBar()
                    MessageBox.Show("Error in Tally Connection: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try


                Try
                    HttpReplace()
                Catch ex As Exception

                End Try

                ' The progress bar is closed before extraction. The processThread message that
                ' follows names the ledger in its escaped form, so a name with & appears with
                ' &amp;.
                EndProgressBar()

                '***PERFORMING DATA EXTRACTION***'
                WINCER_PF.processThread.Show("Extracting " + Ledger + " Transactions...Please wait...")

                ' For strings, = Nothing is also true for an empty string. An empty response
                ' therefore skips only this ledger, and the next ledger is requested.
                If strResponse = Nothing Then
                    EndProgressBar()
                    Continue For
                End If

                '***REMOVING LINEBREAK HTML CHARACTERS FROM THE STRING***'
                Try
                    ' Literal line-break references and &quot; entities are deleted outright, not
                    ' decoded, before parsing. Example: "Line1&#13;&#10;Line2" becomes
                    ' "Line1Line2", and quoted text in any value loses its quote marks.
                    Dim source As String = strResponse
                    Dim regex As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    Dim result As String = regex.Replace(source, "")
                    strResponse = result
                Catch ex As Exception

                End Try

                Try
                    ' Character code 5 is a control character that XML 1.0 does not allow, so
                    ' XmlDocument.Load would reject the text. It is therefore turned into a space.
                    ' The same replacement is repeated below and finds nothing left to change.
                    strResponse = strResponse.Replace(ChrW(5), " ")
                Catch ex As Exception

                End Try


                ' Rows from the previous ledger are removed so that each worksheet receives only
                ' its own ledger's vouchers.
                DGV_DisplayExt.Rows.Clear()

                Try
                    strResponse = strResponse.Replace(ChrW(5), " ")
                Catch ex As Exception

                End Try

                Try

                    '***CREATING XML OBJECT***'
                    Dim xmlObj1 As New XmlDocument()

                    '***RECORDING/GRABBING CONTENT OF RESPONSEXML(STRRESPONSE) TO XMLOBJ1***'
                    Try
                        ' Parsing is first tried straight from the string. If that throws,
                        ' GetNewXMLFile is given the response, and the document is loaded from
                        ' test_Db.XML under pfFolderPath. If that load also fails, the error
                        ' leaves this Catch for the Catch closing this block, and no vouchers are
                        ' tabulated for this ledger.
                        xmlObj1.Load(New StringReader(strResponse))
                    Catch ex As Exception
                        GetNewXMLFile(strResponse)
                        xmlObj1.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                    End Try

                    '***TABULATING VOUCHERS BY LOOPING THROUGH VOUCHER$ NODES***'
                    Dim xNodes As XmlNodeList

                    ' The XPath is absolute, so it is matched from the document root whichever
                    ' node it is called on. A reply without this ENVELOPE/BODY/DATA/COLLECTION
                    ' path yields no nodes and therefore no rows.
                    xNodes = xmlObj1.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")

                    For Each xn As XmlNode In xNodes

                        ' These start empty, so a voucher missing a node keeps "" for that field.
                        ' dates starts as Nothing and stays Nothing when DATE is absent or empty.
                        Dim DateVal As String = ""

                        Dim VchType_Val As String = ""
                        Dim VchNo_Val As String = ""

                        Dim dates As String = Nothing

                        Try


                            ' A missing DATE, VOUCHERTYPENAME or VOUCHERNUMBER makes
                            ' SelectSingleNode return Nothing. InnerText then throws into the
                            ' Catch below, which leaves every field after the missing one empty.
                            DateVal = xn.SelectSingleNode("DATE").InnerText

                            VchType_Val = xn.SelectSingleNode("VOUCHERTYPENAME").InnerText

                            Try
                                ' Only vouchers whose type text equals "Journal" go on, and
                                ' Continue For moves the voucher loop to the next voucher. When
                                ' VOUCHERTYPENAME is absent, the throw above happens before this
                                ' test, so that voucher is tabulated with an empty type.
                                If VchType_Val = "Journal" Then

                                Else
                                    Continue For
                                End If
                            Catch ex As Exception

                            End Try

                            VchNo_Val = xn.SelectSingleNode("VOUCHERNUMBER").InnerText

                        Catch ex As Exception

                        End Try


                        Try
                            ' DATE is read as eight digits in year-month-day order. Characters 0–3
                            ' hold the year, 4–5 the month and 6–7 the day.
                            If DateVal IsNot Nothing AndAlso DateVal <> "" Then
                                dates = CStr(CDate(DateVal.Substring(6, 2) + "/" + DateVal.Substring(4, 2) + "/" + DateVal.Substring(0, 4)))
                                ' The displayed date is the day digits, then the month name from
                                ' getMonthName, then the year, joined by single spaces. Example:
                                ' digits YYYY, then 04, then 15 give "15 ", then the result of
                                ' getMonthName("04"), then " YYYY".
                                dates = DateVal.Substring(6, 2) + " " + getMonthName(DateVal.Substring(4, 2)) + " " + DateVal.Substring(0, 4)
                            End If

                        Catch ex As Exception
                            ' With a short DATE this Substring throws as well. The outer
                            ' handler then ends the voucher loop for this ledger, and only the
                            ' rows added so far reach the sheet.
                            dates = DateVal.Substring(6, 2) + " " + getMonthName(DateVal.Substring(4, 2)) + " " + DateVal.Substring(0, 4)
                        End Try

                        '***DISPLAYING VOUCHERS IN DATAGRID***'

                        '***PUSHING VOUCHERS DETAILS TO THE DATAGRID***'
                        Try
                            ' Setting ColumnCount to 6 on the now unbound grid makes sure cells 0
                            ' to 5 exist before a row is filled. It is set again before every
                            ' added row.
                            DGV_DisplayExt.Refresh()
                            DGV_DisplayExt.ColumnCount = 6
                        Catch ex As Exception

                        End Try

                        '***PUSHING VOUCHERS DETAILS TO THE DATAGRID***'
                        DGV_DisplayExt.Rows.Add()
                        ' The voucher's first row holds its date (cell 0), type (cell 2) and
                        ' number (cell 3). Cell 1 and the amount cells are filled by the first
                        ' ledger entry found below. Cells are always addressed through RowCount -
                        ' 1, the last row of the grid.
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = dates
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VchType_Val
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VchNo_Val


                        '***PUSHING DETAILS TO THE DATAGRID***'
                        Dim xNodes1 As XmlNodeList = xn.SelectNodes("LEDGERENTRIES.LIST")

                        ' dgi counts entries across all three entry lists of the voucher and is
                        ' not reset between them. Only the very first entry, in whichever list,
                        ' fills the voucher's existing row; each later entry adds a new row.
                        ' Example: two LEDGERENTRIES.LIST entries plus one ALLLEDGERENTRIES.LIST
                        ' entry give three rows. A voucher with no entries keeps a single row with
                        ' no ledger name or amount.
                        Dim dgi As Integer = 0

                        For Each xn1 As XmlNode In xNodes1

                            If dgi = 0 Then

                                Dim LedName_Val1 As String = ""
                                Dim LedAmt_Val1 As String = ""

                                Try
                                    ' If either node is missing, the throw leaves the remaining
                                    ' values empty. An empty amount contains no "-", so it takes
                                    ' the cell 5 branch and is written as "".
                                    LedName_Val1 = xn1.SelectSingleNode("LEDGERNAME").InnerText
                                    LedAmt_Val1 = xn1.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try

                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedName_Val1


                                ' Amounts containing a minus sign go to cell 4 and all others to
                                ' cell 5, so each row fills only one amount cell. Example:
                                ' "-1500.00" has no "=", so cell 4 gets "1500.00", while "1500.00"
                                ' goes to cell 5 unchanged.
                                If LedAmt_Val1.Contains("-") Then

                                    If LedAmt_Val1.Contains("=") Then
                                        ' When the text has "=", only the piece between the first
                                        ' and second "=" is kept, with the exact sequence "-₹ "
                                        ' removed. Any other leftover characters are stripped by
                                        ' the clean-up loop after all vouchers. Example: "-100=-₹
                                        ' 100" keeps "-₹ 100" and writes "100".
                                        Dim results() As String = LedAmt_Val1.Split(New Char() {"="c})

                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = results(1).Replace("-₹ ", "")
                                    Else

                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = LedAmt_Val1.Replace("-", "")
                                    End If
                                Else
                                    If LedAmt_Val1.Contains("=") Then
                                        Dim results() As String = LedAmt_Val1.Split(New Char() {"="c})

                                        ' The positive branch removes " ₹ " with a leading space.
                                        ' Characters this misses are removed later by the clean-up
                                        ' loop.
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = results(1).Replace(" ₹ ", "")
                                    Else

                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = LedAmt_Val1

                                    End If
                                End If

                            Else

                                ' Each entry after the first gets a row of its own. The date, type
                                ' and number are copied into that row so that every row carries
                                ' the voucher's identifying fields once it is pasted.
                                Try
                                    DGV_DisplayExt.Refresh()
                                    DGV_DisplayExt.ColumnCount = 6
                                Catch ex As Exception

                                End Try

                                DGV_DisplayExt.Rows.Add()
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = dates
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VchType_Val
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VchNo_Val

                                Dim LedName_Val1 As String = ""
                                Dim LedAmt_Val1 As String = ""

                                Try
                                    LedName_Val1 = xn1.SelectSingleNode("LEDGERNAME").InnerText
                                    LedAmt_Val1 = xn1.SelectSingleNode("AMOUNT").InnerText

                                Catch ex As Exception

                                End Try

                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedName_Val1


                                If LedAmt_Val1.Contains("-") Then

                                    If LedAmt_Val1.Contains("=") Then
                                        Dim results() As String = LedAmt_Val1.Split(New Char() {"="c})

                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = results(1).Replace("-₹ ", "")
                                    Else

                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = LedAmt_Val1.Replace("-", "")
                                    End If
                                Else
                                    If LedAmt_Val1.Contains("=") Then
                                        Dim results() As String = LedAmt_Val1.Split(New Char() {"="c})

                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = results(1).Replace(" ₹ ", "")
                                    Else

                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = LedAmt_Val1

                                    End If
                                End If


                            End If

                            dgi = dgi + 1

                        Next

                        ' ALLLEDGERENTRIES.LIST entries use the same layout. Because dgi carries
                        ' over, these entries add new rows unless no LEDGERENTRIES.LIST entry was
                        ' found. An error here ends only this list for the current voucher.
                        Try

                            Dim xNodes2 As XmlNodeList = xn.SelectNodes("ALLLEDGERENTRIES.LIST")

                            For Each xn2 As XmlNode In xNodes2

                                If dgi = 0 Then

                                    Dim LedName_Val2 As String = ""
                                    Dim LedAmt_Val2 As String = ""

                                    Try
                                        LedName_Val2 = xn2.SelectSingleNode("LEDGERNAME").InnerText
                                        LedAmt_Val2 = xn2.SelectSingleNode("AMOUNT").InnerText

                                    Catch ex As Exception

                                    End Try

                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedName_Val2


                                    If LedAmt_Val2.Contains("-") Then

                                        If LedAmt_Val2.Contains("=") Then
                                            Dim results() As String = LedAmt_Val2.Split(New Char() {"="c})

                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = results(1).Replace("-₹ ", "")
                                        Else

                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = LedAmt_Val2.Replace("-", "")
                                        End If
                                    Else

                                        If LedAmt_Val2.Contains("=") Then
                                            Dim results() As String = LedAmt_Val2.Split(New Char() {"="c})

                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = results(1).Replace(" ₹ ", "")
                                        Else

                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = LedAmt_Val2
                                        End If

                                    End If

                                Else

                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 6
                                    Catch ex As Exception

                                    End Try

                                    DGV_DisplayExt.Rows.Add()
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = dates
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VchType_Val
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VchNo_Val

                                    Dim LedName_Val2 As String = ""
                                    Dim LedAmt_Val2 As String = ""

                                    Try
                                        LedName_Val2 = xn2.SelectSingleNode("LEDGERNAME").InnerText
                                        LedAmt_Val2 = xn2.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try


                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedName_Val2

                                    If LedAmt_Val2.Contains("-") Then

                                        If LedAmt_Val2.Contains("=") Then
                                            Dim results() As String = LedAmt_Val2.Split(New Char() {"="c})

                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = results(1).Replace("-₹ ", "")
                                        Else

                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = LedAmt_Val2.Replace("-", "")
                                        End If
                                    Else

                                        If LedAmt_Val2.Contains("=") Then
                                            Dim results() As String = LedAmt_Val2.Split(New Char() {"="c})

                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = results(1).Replace(" ₹ ", "")
                                        Else

                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = LedAmt_Val2
                                        End If

                                    End If


                                End If

                                dgi = dgi + 1

                            Next

                        Catch ex As Exception

                        End Try

                        Try

                            ' Ledger entries nested under ALLINVENTORYENTRIES.LIST are read from
                            ' their ACCOUNTINGALLOCATIONS.LIST children. They are tabulated the
                            ' same way and continue the dgi count.
                            Dim xNodes3 As XmlNodeList = xn.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")

                            For Each xn3 As XmlNode In xNodes3

                                If dgi = 0 Then

                                    Dim LedName_Val3 As String = ""
                                    Dim LedAmt_Val3 As String = ""

                                    Try
                                        LedName_Val3 = xn3.SelectSingleNode("LEDGERNAME").InnerText
                                        LedAmt_Val3 = xn3.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try

                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedName_Val3


                                    If LedAmt_Val3.Contains("-") Then

                                        If LedAmt_Val3.Contains("=") Then
                                            Dim results() As String = LedAmt_Val3.Split(New Char() {"="c})

                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = results(1).Replace("-₹ ", "")
                                        Else

                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = LedAmt_Val3.Replace("-", "")
                                        End If
                                    Else


                                        If LedAmt_Val3.Contains("=") Then
                                            Dim results() As String = LedAmt_Val3.Split(New Char() {"="c})

                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = results(1).Replace(" ₹ ", "")
                                        Else

                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = LedAmt_Val3
                                        End If

                                    End If

                                Else

                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 6
                                    Catch ex As Exception

                                    End Try

                                    DGV_DisplayExt.Rows.Add()
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = dates
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VchType_Val
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VchNo_Val

                                    Dim LedName_Val3 As String = ""
                                    Dim LedAmt_Val3 As String = ""

                                    Try
                                        LedName_Val3 = xn3.SelectSingleNode("LEDGERNAME").InnerText
                                        LedAmt_Val3 = xn3.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try


                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedName_Val3

                                    If LedAmt_Val3.Contains("-") Then

                                        If LedAmt_Val3.Contains("=") Then
                                            Dim results() As String = LedAmt_Val3.Split(New Char() {"="c})

                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = results(1).Replace("-₹ ", "")
                                        Else

                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = LedAmt_Val3.Replace("-", "")
                                        End If
                                    Else

                                        If LedAmt_Val3.Contains("=") Then
                                            Dim results() As String = LedAmt_Val3.Split(New Char() {"="c})

                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = results(1).Replace(" ₹ ", "")
                                        Else

                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = LedAmt_Val3
                                        End If

                                    End If

                                End If

                                dgi = dgi + 1

                            Next
                        Catch ex As Exception

                        End Try

                    Next

                Catch ex As Exception

                End Try

                Try
                    ' Once all vouchers are in the grid, both amount columns are reduced to digits
                    ' and dots only, and cell 4 first loses every hyphen. Example: "₹ 1,234.50"
                    ' becomes "1234.50". Cells never written stay Nothing and are skipped.
                    For i = 0 To DGV_DisplayExt.Rows.Count - 1
                        If DGV_DisplayExt.Rows(i).Cells(4).Value IsNot Nothing Then
                            DGV_DisplayExt.Rows(i).Cells(4).Value = DGV_DisplayExt.Rows(i).Cells(4).Value.ToString.Replace("-", "")
                            Dim iamt As String = DGV_DisplayExt.Rows(i).Cells(4).Value
                            ' A string compares equal to Nothing when it is empty, so empty cells
                            ' skip the character loop and are written back as empty text.
                            If iamt <> Nothing Then
                                ' The loop runs over the string as it was when the loop began.
                                ' Each Replace removes every copy of the unwanted character, so
                                ' later repeats of that character change nothing.
                                For Each c As Char In iamt
                                    Select Case c
                                        Case "0"c To "9"c
                                            ' Perfect!
                                        Case "."c
                                            ' Acceptable
                                        Case Else
                                            iamt = iamt.Replace(c, String.Empty)
                                    End Select
                                Next
                            End If
                            DGV_DisplayExt.Rows(i).Cells(4).Value = iamt
                        End If
                        If DGV_DisplayExt.Rows(i).Cells(5).Value IsNot Nothing Then
                            ' Cell 5 gets the same filtering without hyphen removal, because
                            ' values placed there never contained "-".
                            Dim iamt As String = DGV_DisplayExt.Rows(i).Cells(5).Value
                            If iamt <> Nothing Then
                                For Each c As Char In iamt
                                    Select Case c
                                        Case "0"c To "9"c
                                            ' Perfect!
                                        Case "."c
                                            ' Acceptable
                                        Case Else
                                            iamt = iamt.Replace(c, String.Empty)
                                    End Select
                                Next
                            End If
                            DGV_DisplayExt.Rows(i).Cells(5).Value = iamt
                        End If
                    Next
                Catch ex As Exception

                End Try

                ' This right alignment affects the grid shown on the form. The worksheet's own
                ' alignment is set separately below.
                DGV_DisplayExt.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                DGV_DisplayExt.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

                ' The active workbook's name is captured here, and that workbook is activated just
                ' below so the new sheet is added to it.
                Dim m_WorkBookName As String = Globals.ThisAddIn.Application.ActiveWorkbook.Name

                ' When the grid has no rows, for example because the reply had no Journal vouchers
                ' or could not be parsed, no worksheet is added and the loop moves to the next
                ' ledger.
                If DGV_DisplayExt.RowCount = 0 Then
                    EndProgressBar()
                    Continue For
                End If

                Globals.ThisAddIn.Application.Workbooks(m_WorkBookName).Activate()
                Globals.ThisAddIn.Application.ActiveWorkbook.Activate()

                ' The second positional argument of Worksheets.Add is After, so the new sheet goes
                ' right after the active sheet and becomes the active one. All formatting below
                ' works on ActiveSheet, and therefore on this new sheet.
                Dim xlWorkSheet1 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                ' Naming is tried twice. The first attempt is "SC_" plus at most 28 characters,
                ' which gives at most 31, the longest sheet name Excel accepts. If Excel refuses
                ' the name, for example because another sheet already has it, the Catch builds a
                ' shorter name with a time suffix.
                Try

                    ' The &amp; escape is undone so the sheet name shows the ledger's own text.
                    LedgerName1 = Ledger.Replace("&amp;", "&")

                    LedgerName1 = REMOVEALPHANUMERIC(LedgerName1)
                    LedgerName1 = LedgerName1.Replace(" ", "_")

                    Try
                        ' Substring throws when the name is shorter than 28 characters, and the
                        ' Catch then keeps the whole name. Example: a 40-character name is cut to
                        ' its first 28.
                        LedgerName1 = LedgerName1.Substring(0, 28)
                    Catch ex As Exception
                        LedgerName1 = LedgerName1
                    End Try

                    ' The name is set on ActiveSheet, which is the sheet just added.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "SC_" + LedgerName1

                Catch ex As Exception

                    LedgerName2 = Ledger.Replace("&amp;", "&")

                    LedgerName2 = REMOVEALPHANUMERIC(LedgerName2)
                    LedgerName2 = LedgerName2.Replace(" ", "_")

                    Try
                        LedgerName2 = LedgerName2.Substring(0, 20)
                    Catch
                        LedgerName2 = LedgerName2
                    End Try

                    ' Now.Millisecond lies between 0 and 999, so the fallback is at most 20 + 1 +
                    ' 3 characters, or 27 with "SC_". If this name is also refused, the error
                    ' leaves this Catch and reaches the method's outermost Catch, which ends the
                    ' run for all remaining ledgers.
                    LedgerName2 = LedgerName2 & "_" & Now.Millisecond

                    Globals.ThisAddIn.Application.ActiveSheet.Name = "SC_" + LedgerName2

                End Try

                Try
                    Delimiters()
                Catch ex As Exception

                End Try

                ' Row 1 receives the grid's header texts. Excel cells are 1-based, so grid column
                ' c goes to sheet column c + 1, which puts grid cells 4 and 5 in columns E and F.
                For c As Integer = 0 To DGV_DisplayExt.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, c + 1) = (DGV_DisplayExt.Columns(c).HeaderText.ToString())
                Next

                Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim misValue As Object = System.Reflection.Missing.Value

                With xlWorkSheet
                    ' Row 1 is made bold before the paste. Range with Missing as its second
                    ' argument refers only to A1, and its entire row is taken.
                    .Range("A1", misValue).EntireRow.Font.Bold = True

                    ' Copying without header text lets the paste at A2 put only data rows under
                    ' the headers written above. SelectAll is needed because GetClipboardContent
                    ' takes only selected cells. The text is tab-separated, so Excel splits it
                    ' into columns on paste, and whatever the user had on the clipboard is
                    ' replaced.
                    DGV_DisplayExt.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    DGV_DisplayExt.SelectAll()
                    Dim clipText As String = TryCast(DGV_DisplayExt.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                    Clipboard.SetText(clipText, TextDataFormat.UnicodeText)

                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Paste()
                End With

                releaseObject1(xlWorkSheet)

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                ' Every used cell is first aligned top-left. The header row and several columns
                ' are realigned further down, and those later settings win.
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                ' With row 2 selected the active cell is A2, so FreezePanes keeps row 1 fixed
                ' while scrolling and freezes no columns.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select

                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                ' The header row is centred both ways and made bold. The same three settings are
                ' applied again further down, after the column changes.
                With Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow
                    .VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                End With

                With Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow
                    .HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                End With

                With Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font
                    .bold = True
                End With

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                ' Each used column is checked after autofit. Any column wider than 80 is capped at
                ' 80 and its text wrapped, so a column fitted to 120 becomes 80 with wrapping.
                For i As Object = 0 To (Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1) Step 1

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select

                    ' Selection refers to the column selected on the line above, which is why each
                    ' column is selected before its width is read.
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then

                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80

                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True

                    End If

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select

                Next

                Try
                    ' Column A is right-aligned here after being set to left above, and this later
                    ' setting is the one that stays. Columns D, E and F are then right-aligned as
                    ' well. Application.Cells refers to the active sheet, which is the new one.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.Cells(1, 1).Select
                Catch ex As Exception

                End Try

                Try
                    ' Columns E and F receive grid cells 4 and 5, the amounts, and get Excel's
                    ' built-in Comma style.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception

                End Try

                ' Selecting A1 again moves the selection off the amount columns before the header
                ' row is restyled.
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

                Try
                    HormoniseColName()
                Catch ex As Exception

                End Try

                EndProgressBar()

                Try
                    ' test_Db.XML is removed after each ledger's sheet is built, whether or not
                    ' this ledger used the fallback load.
                    If File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                        File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                    End If
                Catch ex As Exception

                End Try

                Try
                    ' Delete_EmptyColumns and FreezeHeaderRow each run twice. Errors from
                    ' Delete_EmptyColumns are ignored, while FreezeHeaderRow is called without a
                    ' handler, so its errors reach the outermost Catch.
                    Delete_EmptyColumns()
                Catch ex As Exception

                End Try

                FreezeHeaderRow()

                Try
                    Delete_EmptyColumns()
                Catch ex As Exception

                End Try

                FreezeHeaderRow()

                ' All columns are autofitted again at the end, after the column deletions have
                ' run.
                Globals.ThisAddIn.Application.ActiveSheet.Columns().AutoFit

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                ' Selection.AutoFilter with no arguments switches Excel's filter on for the region
                ' around A1, covering the header row and the pasted data.
                Globals.ThisAddIn.Application.Selection.AutoFilter

            Next

        Catch ex As Exception

        End Try

    End Sub


End Class
