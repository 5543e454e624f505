' Builds an XML export request for each ledger name in Ary_TDSLiabilityDuringYearLedgers, covering
' that ledger's vouchers between the two date pickers, and fetches the reply through
' Response_TallyRequest. Each reply becomes rows of the DGV_LedVch_Summary grid. Ledger names are
' escaped before they go into the request. The reply is patched, flattened and parsed with
' XmlDocument, and a file-based load is the fallback when direct parsing fails. The form fields
' Ledger, RequestXML and Validation carry state from step to step. After the loop the grid goes
' into a new worksheet of the active workbook, or a "No Records Found" sheet is made, and the
' sheet is then aligned, filtered, cleared of rows with a blank column D and sorted.
Imports System.Data.SqlClient
Imports System.Reflection
Imports WINCER_PF
Imports System.IO
Imports System.Web.Script.Serialization
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Xml
Imports System.Linq
Imports System.Security.Cryptography
Imports Newtonsoft
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Core
Imports Microsoft.Office.Tools.Excel
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Win32
Imports T_CAAT.GlobalVariable1
Partial Public Class Frm_LedgerScrutiny_3



    ''' <summary>
    ''' Runs the whole extraction in one pass. Rows from every ledger accumulate in the same grid,
    ''' and the grid is only written to Excel after the loop over all ledgers ends.
    ''' </summary>
    Private Sub TDSLiabilityDuringYearLedgers4LedgerOption()

        ' Screen updating and alerts are switched off for the run. With alerts off, the worksheet
        ' deletes inside the loop go through without a confirmation prompt.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' The data source is cleared first because Rows.Clear throws on a data-bound grid. After
        ' both steps the grid starts empty, so RowCount later counts only rows added in this run.
        DGV_LedVch_Summary.DataSource = Nothing
        DGV_LedVch_Summary.Rows.Clear()
        STartProgressBar()
        Dim xmlResponse As String = Nothing

        ' RequestXML is a form field and is rebuilt in full for every ledger inside the loop.
        RequestXML = Nothing
        ' Each ledger is requested, parsed and appended to the grid in turn. An exception for one
        ' ledger ends the work on that ledger only, and the loop goes on with the next name.
        For Each item1 In Ary_TDSLiabilityDuringYearLedgers
            ' Ledger is a form field, not a local. It keeps the escaped name through the request
            ' and the reply fix-up, and is decoded again only when grid rows are written.
            Ledger = item1.ToString
            ' Each check below runs in turn, so every listed character found is rewritten. Double
            ' quotes are removed rather than escaped. The accented letters become numeric
            ' character references so the name can sit inside the XML request text.
            If Ledger.Contains("&") Then
                Try
                    ' The ampersand must be escaped before the accented letters. Done afterwards,
                    ' it would also hit the "&" of each new reference, so "Ô" would end as
                    ' "&amp;#212;" instead of "&#212;".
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


            ' Everything from building the request to the empty-reply check sits in this Try. Any
            ' exception there, including one caused by a Nothing reply, lands in the Catch further
            ' down.
            Try
                ' The envelope asks for the Ledger Vouchers report in XML for this one ledger, and
                ' the TDL block modifies that report to set the period and the explode flags.
                ' Dates are built from the day, month and year parts without zero padding, so day
                ' 5 of month 3 is sent as "5/3/" followed by the four-digit year.
                RequestXML = "<ENVELOPE>" &
       "<HEADER>" &
          "<VERSION>1</VERSION>" &
          "<TALLYREQUEST>Export</TALLYREQUEST>" &
          "<TYPE>Data</TYPE>" &
          "<ID>Ledger Vouchers</ID>" &
       "</HEADER>" &
       "<BODY>" &
         "<DESC>" &
           "<STATICVARIABLES>" &
                "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" &
                "<LEDGERNAME>" & Ledger & "</LEDGERNAME>" &
             "</STATICVARIABLES>" &
            "<TDL>" &
              "<TDLMESSAGE>" &
                "<REPORT NAME=""Ledger Vouchers"" ISMODIFY=""Yes"">" &
                      "<ADD> SET:ExplodeVNum :""Yes""</ADD>" &
                      "<ADD> SET: ExplodeFlag :""No""</ADD>" &
                      "<ADD> SET: SVFROMDATE :""" & Dtp_StartDate_Ext.Value.Day & "/" & Dtp_StartDate_Ext.Value.Month & "/" & Dtp_StartDate_Ext.Value.Year & """</ADD>" &
                      "<ADD> SET: SVTODATE :""" & Dtp_EndDate_Ext.Value.Day & "/" & Dtp_EndDate_Ext.Value.Month & "/" & Dtp_EndDate_Ext.Value.Year & """</ADD>" &
                      "<ADD> SET:ExplodeNarrFlag :""No""</ADD>" &
                  "</REPORT>" &
            "</TDLMESSAGE>" &
           "</TDL>" &
        "</DESC>" &
    "</BODY>" &
"</ENVELOPE>"

                xmlResponse = Nothing
                ' Response_TallyRequest is called with no arguments, after RequestXML has been
                ' assigned just above. If it returns Nothing, the Contains check below throws at
                ' the latest, and the outer Catch takes over.
                xmlResponse = Response_TallyRequest()

                If Ledger.Contains("&#194;") Then
                    Try
                        xmlResponse = xmlResponse.Replace("?", "Â")
                    Catch ex As Exception
                    End Try
                    Try
                        xmlResponse = xmlResponse.Replace("�", "Â")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#264;") Then
                    Try
                        xmlResponse = xmlResponse.Replace("?", "Ĉ")
                    Catch ex As Exception
                    End Try
                    Try
                        xmlResponse = xmlResponse.Replace("�", "Ĉ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#202;") Then
                    Try
                        xmlResponse = xmlResponse.Replace("?", "Ê")
                    Catch ex As Exception
                    End Try
                    Try
                        xmlResponse = xmlResponse.Replace("�", "Ê")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#284;") Then
                    Try
                        xmlResponse = xmlResponse.Replace("?", "Ĝ")
                    Catch ex As Exception
                    End Try
                    Try
                        xmlResponse = xmlResponse.Replace("�", "Ĝ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#292;") Then
                    Try
                        xmlResponse = xmlResponse.Replace("?", "Ĥ")
                    Catch ex As Exception
                    End Try
                    Try
                        xmlResponse = xmlResponse.Replace("�", "Ĥ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#206;") Then
                    Try
                        xmlResponse = xmlResponse.Replace("?", "Î")
                    Catch ex As Exception
                    End Try
                    Try
                        xmlResponse = xmlResponse.Replace("�", "Î")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#308;") Then
                    Try
                        xmlResponse = xmlResponse.Replace("?", "Ĵ")
                    Catch ex As Exception
                    End Try
                    Try
                        xmlResponse = xmlResponse.Replace("�", "Ĵ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#212;") Then
                    Try
                        xmlResponse = xmlResponse.Replace("?", "Ô")
                    Catch ex As Exception
                    End Try
                    Try
                        xmlResponse = xmlResponse.Replace("�", "Ô")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#348;") Then
                    Try
                        xmlResponse = xmlResponse.Replace("?", "Ŝ")
                    Catch ex As Exception
                    End Try
                    Try
                        xmlResponse = xmlResponse.Replace("�", "Ŝ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#219;") Then
                    Try
                        xmlResponse = xmlResponse.Replace("?", "Û")
                    Catch ex As Exception
                    End Try
                    Try
                        xmlResponse = xmlResponse.Replace("�", "Û")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#372;") Then
                    Try
                        xmlResponse = xmlResponse.Replace("?", "Ŵ")
                    Catch ex As Exception
                    End Try
                    Try
                        xmlResponse = xmlResponse.Replace("�", "Ŵ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#374;") Then
                    Try
                        xmlResponse = xmlResponse.Replace("?", "Ŷ")
                    Catch ex As Exception
                    End Try
                    Try
                        xmlResponse = xmlResponse.Replace("�", "Ŷ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#7824;") Then
                    Try
                        xmlResponse = xmlResponse.Replace("?", "Ẑ")
                    Catch ex As Exception
                    End Try
                    Try
                        xmlResponse = xmlResponse.Replace("�", "Ẑ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#226;") Then
                    Try
                        xmlResponse = xmlResponse.Replace("?", "â")
                    Catch ex As Exception
                    End Try
                    Try
                        xmlResponse = xmlResponse.Replace("�", "â")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#265;") Then
                    Try
                        xmlResponse = xmlResponse.Replace("?", "ĉ")
                    Catch ex As Exception
                    End Try
                    Try
                        xmlResponse = xmlResponse.Replace("�", "ĉ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#234;") Then
                    Try
                        xmlResponse = xmlResponse.Replace("?", "ê")
                    Catch ex As Exception
                    End Try
                    Try
                        xmlResponse = xmlResponse.Replace("�", "ê")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#285;") Then
                    Try
                        xmlResponse = xmlResponse.Replace("?", "ĝ")
                    Catch ex As Exception
                    End Try
                    Try
                        xmlResponse = xmlResponse.Replace("�", "ĝ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#293;") Then
                    Try
                        xmlResponse = xmlResponse.Replace("?", "ĥ")
                    Catch ex As Exception
                    End Try
                    Try
                        xmlResponse = xmlResponse.Replace("�", "ĥ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#238;") Then
                    Try
                        xmlResponse = xmlResponse.Replace("?", "î")
                    Catch ex As Exception
                    End Try
                    Try
                        xmlResponse = xmlResponse.Replace("�", "î")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#309;") Then
                    Try
                        xmlResponse = xmlResponse.Replace("?", "ĵ")
                    Catch ex As Exception
                    End Try
                    Try
                        xmlResponse = xmlResponse.Replace("�", "ĵ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#244;") Then
                    Try
                        xmlResponse = xmlResponse.Replace("?", "ô")
                    Catch ex As Exception
                    End Try
                    Try
                        xmlResponse = xmlResponse.Replace("�", "ô")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#349;") Then
                    Try
                        xmlResponse = xmlResponse.Replace("?", "ŝ")
                    Catch ex As Exception
                    End Try
                    Try
                        xmlResponse = xmlResponse.Replace("�", "ŝ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#251;") Then
                    Try
                        xmlResponse = xmlResponse.Replace("?", "û")
                    Catch ex As Exception
                    End Try
                    Try
                        xmlResponse = xmlResponse.Replace("�", "û")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#373;") Then
                    Try
                        xmlResponse = xmlResponse.Replace("?", "ŵ")
                    Catch ex As Exception
                    End Try
                    Try
                        xmlResponse = xmlResponse.Replace("�", "ŵ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#375;") Then
                    Try
                        xmlResponse = xmlResponse.Replace("?", "ŷ")
                    Catch ex As Exception
                    End Try
                    Try
                        xmlResponse = xmlResponse.Replace("�", "ŷ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#7825;") Then
                    Try
                        xmlResponse = xmlResponse.Replace("?", "ẑ")
                    Catch ex As Exception
                    End Try
                    Try
                        xmlResponse = xmlResponse.Replace("�", "ẑ")
                    Catch ex As Exception
                    End Try
                Else
                    xmlResponse = xmlResponse.Replace("?", "")
                End If

                ' A reply that is only an empty envelope counts as no data for this ledger.
                ' Validation becomes "Yes" and the ledger is skipped before any worksheet is
                ' added, so it contributes no grid rows.
                If xmlResponse.Contains("<ENVELOPE></ENVELOPE>") Then
                    Validation = "Yes"

                    Continue For
                Else
                    Validation = "No"
                End If
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' After this message the loop skips this ledger and goes on to the next one.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("No response received from Tally", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

                EndProgressBar()
                Continue For
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            Dim xmlResponseString As String = Nothing
            xmlResponseString = RTxt_XML.Text
            xmlResponseString = xmlResponse
            If Not String.IsNullOrEmpty(xmlResponseString) Then Clipboard.SetText(xmlResponseString)
            ' Adding a worksheet makes the new sheet the active one, and the ActiveSheet.Delete
            ' further down in this iteration removes the active sheet again.
            Dim xlSheet As Object = CType(Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(,
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name)), Object)
            ' The reply is flattened to one line by turning each CR and each LF into a space. The
            ' six-space match below therefore depends on the whitespace the reply had between
            ' elements.
            Try
                Try
                    xmlResponseString = xmlResponseString.Replace(vbCr, " ")
                Catch ex As Exception

                End Try
                Try
                    xmlResponseString = xmlResponseString.Replace(vbLf, " ")
                Catch ex As Exception

                End Try
                ' Empty date elements are removed so they are not counted as DSPVCHDATE nodes. The
                ' number of date nodes decides how many grid rows this ledger gets.
                If xmlResponseString.Contains("<DSPVCHDATE></DSPVCHDATE>") Then
                    xmlResponseString = xmlResponseString.Replace("<DSPVCHDATE></DSPVCHDATE>", "")
                End If
                ' An empty VCHLEDNARREXPLOSION element is inserted after every closing credit
                ' amount tag.
                If xmlResponseString.Contains("</DSPVCHCRAMT>") Then
                    xmlResponseString = xmlResponseString.Replace("</DSPVCHCRAMT>", "</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>")
                End If
                ' Where the reply already had a VCHLEDNARREXPLOSION element exactly six spaces
                ' after the credit amount, the empty element just inserted is taken out again, and
                ' the original one is kept.
                If xmlResponseString.Contains("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>") Then
                    xmlResponseString = xmlResponseString.Replace("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>", "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>")
                End If
            Catch ex As Exception

            End Try
            xmlResponse = xmlResponseString
            Try
                xmlResponse = xmlResponse.Replace("""", "").Trim
            Catch ex As Exception

            End Try
            Try
                Clipboard.Clear()

            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' The sheet added earlier in this iteration is removed here. DisplayAlerts is set
                ' again just before, so no prompt appears.
                Globals.ThisAddIn.Application.ActiveSheet.Delete
            Catch ex As Exception

            End Try

            ' EndProgressBar runs for every ledger that reaches this point, and a per-ledger
            ' status message is shown in its place.
            EndProgressBar()

            ' Ledger still holds the escaped form here, so an "&" shows as "&amp;".
            processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")

            ' In Visual Basic, comparing a string with = Nothing is also true for an empty string,
            ' so an empty reply skips the regex cleanup as well.
            If xmlResponse = Nothing Then
                EndProgressBar()

            Else
                Try
                    Dim input As String = xmlResponse
                    ' Removes encoded CR/LF pairs, single CR or LF references and &quot; entities
                    ' left in element text.
                    Dim pattern = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    Dim result As String = pattern.Replace(input, "")
                    xmlResponse = result
                Catch ex As Exception

                End Try
            End If
            Try
                ' Character code 5 is not allowed in an XML 1.0 document, and XmlDocument.Load
                ' would reject a reply that still held one. Each such character becomes a space.
                xmlResponse = xmlResponse.Replace(ChrW(5), " ")
            Catch ex As Exception

            End Try
            ' Any exception from here to the end of row filling, including a failed fallback load,
            ' ends the work on this ledger with EndProgressBar and no message.
            Try
                Dim xmlDoc As New XmlDocument()

                Try
                    ' If the text does not parse, GetNewXMLFile is given the reply and the
                    ' document is loaded from test_Db.XML under pfFolderPath instead. That file is
                    ' deleted at the end of the method, but only on the path where rows were
                    ' exported and formatted.
                    xmlDoc.Load(New StringReader(xmlResponse))
                Catch ex As Exception
                    GetNewXMLFile(xmlResponse)
                    xmlDoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try

                Try
                    xmlResponse = xmlResponse.Replace("&amp:", "&")
                Catch ex As Exception

                End Try
                ' The path starts with "/", so it is matched from the document root. It yields the
                ' root ENVELOPE element once when the root has that name, and all six lists below
                ' are read from that root's direct children.
                Dim xnlist As XmlNodeList = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE")
                ' Each list is filled on its own, in document order, and grid row i takes entry i
                ' from every list. The lists only line up while each voucher yields one element of
                ' each kind. Note what each list holds: vendorname holds dates (column A),
                ' vouchertype holds DSPVCHLEDACCOUNT text (column C), and no holds DSPVCHTYPE text
                ' (column D).
                Dim vendorname As String = Nothing
                Dim aryvendorname As New ArrayList()
                Dim vouchertype As String = Nothing
                Dim aryvoucherttype As New ArrayList()
                Dim no As String = Nothing
                Dim aryno As New ArrayList()
                Dim vchnumber As String = Nothing
                Dim aryvchnumber As New ArrayList()
                Dim debit As String = Nothing
                Dim arydebit As New ArrayList()
                Dim credit As String = Nothing
                Dim arycredit As New ArrayList()

                For Each xn As XmlNode In xnlist
                    Dim count As Integer = 0
                    Dim xnlist1 As XmlNodeList = xn.SelectNodes("DSPVCHDATE")
                    For Each xn1 As XmlNode In xnlist1
                        Try
                            vendorname = xn1.InnerText
                            ' The date text is wrapped as CDate('...') before it reaches column A.
                            ' After the grid is pasted, the Find/Replace on column A near the end
                            ' of the method turns CDate('x') back into x.
                            vendorname = "CDate('" & vendorname & "')"
                            aryvendorname.Add(vendorname)
                        Catch ex As Exception
                        End Try
                    Next
                    Dim xnlist2 As XmlNodeList = xn.SelectNodes("DSPVCHLEDACCOUNT")
                    For Each xn1 As XmlNode In xnlist2
                        Try
                            vouchertype = xn1.InnerText
                            aryvoucherttype.Add(vouchertype)
                        Catch ex As Exception
                        End Try
                    Next
                    Dim xnlist3 As XmlNodeList = xn.SelectNodes("DSPVCHTYPE")
                    For Each xn1 As XmlNode In xnlist3
                        Try
                            ' An empty voucher type is stored as "-" so its cell is not blank.
                            ' Blank cells in column D are what the row clean-up near the end
                            ' deletes.
                            If Not xn1.InnerText = "" Then
                                no = xn1.InnerText
                            Else
                                no = "-"
                            End If
                            aryno.Add(no)
                        Catch ex As Exception
                        End Try
                    Next
                    Dim xnlist4 As XmlNodeList = xn.SelectNodes("DSPEXPLVCHNUMBER")
                    For Each xn1 As XmlNode In xnlist4
                        Try
                            ' An empty voucher number is stored as "-" in the same way, so column
                            ' E gets no blank from an empty element.
                            If Not xn1.InnerText = "" Then
                                vchnumber = xn1.InnerText
                                ' Drops the first six characters, then trims and drops the last
                                ' one. A 10-character value with no space after the sixth keeps
                                ' characters 7 to 9. The length used is taken after Trim. Any
                                ' value that throws here is not added, so later entries in this
                                ' list move up one row.
                                vchnumber = vchnumber.Remove(0, 6).Trim
                                vchnumber = vchnumber.Remove(vchnumber.Length - 1)
                            Else
                                vchnumber = "-"
                            End If
                            aryvchnumber.Add(vchnumber)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim xnlist5 As XmlNodeList = xn.SelectNodes("DSPVCHDRAMT")
                    For Each xn1 As XmlNode In xnlist5
                        Try
                            debit = xn1.InnerText
                            ' Every minus sign is stripped from the debit text, so "-1500.00" is
                            ' stored as "1500.00". Credit amounts are kept exactly as sent.
                            debit = debit.Replace("-", "")
                            arydebit.Add(debit)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim xnlist6 As XmlNodeList = xn.SelectNodes("DSPVCHCRAMT")
                    For Each xn1 As XmlNode In xnlist6
                        Try
                            credit = xn1.InnerText
                            arycredit.Add(credit)
                        Catch ex As Exception
                        End Try
                    Next

                    ' One grid row is added per date node even when another list is shorter. Each
                    ' cell assignment sits in its own Try, so a missing entry leaves that cell
                    ' empty instead of stopping the row.
                    For i As Integer = 0 To xnlist1.Count - 1

                        DGV_LedVch_Summary.Rows.Add()

                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(0).Value = aryvendorname(i)
                        Catch ex As Exception

                        End Try
                        ' HtmlDecode runs on the same field for every row, so after the first row
                        ' of a ledger, Ledger already holds the plain name.
                        Try
                            ' Character references such as "&amp;" and "&#194;" are turned back for display.
                            Ledger = System.Net.WebUtility.HtmlDecode(Ledger)
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(1).Value = Ledger
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(2).Value = aryvoucherttype(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(3).Value = aryno(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(4).Value = aryvchnumber(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(5).Value = arydebit(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(6).Value = arycredit(i)
                        Catch ex As Exception

                        End Try

                    Next
                Next
            Catch ex As Exception
                EndProgressBar()
            End Try
        Next

        GFName = "TDSLiabilityDuringYear"
        ' With no rows from any ledger, a new sheet holding only a "No Records Found" line is
        ' made, and the method returns at Exit Sub. If any step in that Try throws, control falls
        ' through to FreezeHeaderRow and the branch below.
        If DGV_LedVch_Summary.RowCount = 0 Then
            Try
                Dim xlSheet As Object = CType(Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(,
                Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name)), Object)
                Dim sheetName As String = "TDSLiabilityDuringYear"
                Try
                    ' ListOfSheetNames is given the base name, and its result becomes the sheet
                    ' name. If that call or the rename throws, the sheet keeps the default name
                    ' Excel gave it.
                    SheetFileName = ListOfSheetNames(sheetName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
                Catch ex As Exception
                End Try
                ' The whole sheet is selected here, so the Bold setting below applies to every
                ' cell, not only A1.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                Globals.ThisAddIn.Application.Selection.ClearContents
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "No Records Found"
                Globals.ThisAddIn.Application.Selection.Font.Bold = True
                Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Exit Sub
            Catch ex1 As Exception
            End Try
        Else
            ' Validation is reset here. This drops any "Yes" left by an empty reply for a ledger
            ' earlier in the loop before the sheet with rows is built.
            Validation = "No"
            Dim xlSheet As Object = CType(Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(,
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name)), Object)
            Dim sheetName As String = "TDSLiabilityDuringYear"
            Try
                SheetFileName = ListOfSheetNames(sheetName)
                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
            Catch ex As Exception
            End Try

            Try
                Delimiters()
            Catch ex As Exception
            End Try
            Dim col As Integer = 0
            For col = 0 To DGV_LedVch_Summary.Columns.Count - 1
                ' Row 1 receives the grid's header texts in column order, so the data starts at
                ' row 2.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, col + 1) = DGV_LedVch_Summary.Columns.Item(col).HeaderText.ToString
            Next
            Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = Missing.Value
            With xlWorkSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True
                ' The grid is copied without headers as Unicode text, with a tab between values in
                ' a row. Excel's Paste splits that text into separate cells.
                DGV_LedVch_Summary.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_LedVch_Summary.SelectAll()
                Dim dg_content As String = TryCast(DGV_LedVch_Summary.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(dg_content, TextDataFormat.UnicodeText)

                ' The target range covers the grid's columns and its rows shifted down by the
                ' header row. With 7 columns and 120 rows, it runs from A2 to the letter
                ' ConvertToLetter gives for 7, followed by 121.
                .Range("A2:" & ConvertToLetter(DGV_LedVch_Summary.ColumnCount) & DGV_LedVch_Summary.RowCount + 1, misValue).Select()
                .Paste()
                Clipboard.Clear()
            End With
            releaseObject1(xlWorkSheet)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select
            ' Selecting row 2 before setting FreezePanes freezes everything above it, so the
            ' header row stays in view while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

            Dim k As Object
            ' Columns were autofitted just before this loop. Any column now wider than 80 is
            ' capped at 80 and switched to wrapped text, so long values grow in height instead of
            ' width.
            For k = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, k + 1).entirecolumn.select
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, k + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, k + 1).select
            Next
        End If
        FreezeHeaderRow()

        ' Or in Visual Basic evaluates both tests. Either one being true leads only to stripping
        ' the CDate wrapper and returning, without the filtering, alignment, sorting and file
        ' deletion of the Else branch.
        If DGV_LedVch_Summary.RowCount = 0 Or Validation = "Yes" Then
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select
                ' The two replacements take "CDate('" and "')" out of column A only, using partial
                ' matches, and leave the bare date text.
                Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Catch ex As Exception

            End Try
            Exit Sub
        Else
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select
            Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Try
                HormoniseColName()
            Catch ex As Exception

            End Try
            Try

                Globals.ThisAddIn.Application.Range("A1").Select()
                ' AutoFilter on a single cell applies to the region around it, which on this new
                ' sheet is the pasted table with its header row.
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            Try
                ' Alignment is set by column: A right, B and C left, D to F right, G left. Each
                ' range is widened to whole columns before its alignment is set.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Range("D2:F2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception

            End Try

            Try
                ' Columns F and G hold the debit and credit values from grid cells 5 and 6, and
                ' they get the Comma number style.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try


            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Globals.ThisAddIn.Application.Selection.EntireRow.Select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception

            End Try
            Try
                ' Rows whose column D cell is blank are deleted. Empty voucher types were stored
                ' as "-", so blank D cells come from rows where that list ran short. SpecialCells
                ' raises an error when no blank cell exists, and the Catch absorbs it.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("D").SpecialCells(Excel.XlCellType.xlCellTypeBlanks).EntireRow.Delete
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                ' The sort is set up through the worksheet named by LedgerName1. Its keys are
                ' column A, then D, then E, all ascending, over the full sheet, with row 1 treated
                ' as the header.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Clear()
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("A2:A1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("D2:D1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("E2:E1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
                With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort
                    .SetRange(Globals.ThisAddIn.Application.Range("A1:XFD1048576"))
                    .Header = Excel.XlYesNoGuess.xlYes
                    .MatchCase = False
                    .Orientation = Excel.Constants.xlBoth
                    .SortMethod = Excel.XlSortMethod.xlPinYin
                    .Apply()
                End With
            Catch ex As Exception

            End Try
            Try
                ' Removes the fallback XML file, if one was written during parsing.
                If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") = True Then
                    System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try
        End If

    End Sub
End Class
