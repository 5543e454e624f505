' Builds an export request for each ledger in Ary_FixedAssetsLedgers, covering that ledger's
' vouchers between the start and end date pickers. It gets the reply from Response_TallyRequest
' and turns each voucher entry in it into a row of the DGV_LedVch_Summary grid. The reply is
' cleaned in several text passes before XmlDocument loads it; if direct loading fails, it is
' loaded from a file instead. After all ledgers, the grid is pasted into a new worksheet through
' the clipboard, or a "No Records Found" sheet is written when the grid is empty. The sheet is
' then formatted and sorted, and rows with a blank debit or a debit under 5000 are removed before
' the debit column is renamed Amount.
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports excel = Microsoft.Office.Interop.Excel
Imports System.Xml
Imports Excel1 = Microsoft.Office.Interop.Excel

Imports DataTable = System.Data.DataTable

Imports Microsoft.Office.Interop.Excel._Worksheet

Imports System.Collections
Imports System.ComponentModel
Imports System.Data
Imports System.Drawing
Imports System.IO
Imports System.Windows.Forms

Partial Public Class Frm_LedgerScrutiny_3
    Inherits System.Windows.Forms.Form
#Region "Additional Filters Conditions"

    ''' <summary>
    ''' Runs the whole extract in one pass, and the grid is the hand-off between the ledger loop and
    ''' the worksheet stage, so rows from every ledger build up before any sheet is written. An
    ''' error for one ledger is caught inside the loop and processing moves on to the next ledger
    ''' rather than leaving the method.
    ''' </summary>
    Private Sub FixedAssets4AdditionalValue4LedgerOption()

        ' Screen updating and alerts are turned off for the many selections and deletions that
        ' follow; with alerts off, deleting a worksheet does not ask the user to confirm.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' A bound DataGridView raises an error on Rows.Clear, so the data source is removed first;
        ' the grid then starts empty and rows from an earlier run are not mixed into this export.
        DGV_LedVch_Summary.DataSource = Nothing
        DGV_LedVch_Summary.Rows.Clear()
        STartProgressBar()
        Dim TallyResponse As String = Nothing
        ' RequestXML is a shared field, rebuilt for each ledger below.
        RequestXML = Nothing
        Dim EndRow As Integer
        For Each itm In Ary_FixedAssetsLedgers
            ' The shared Ledger field holds the current name, and the request, the reply repair,
            ' the progress message and the grid's ledger column all read it.
            Ledger = itm.ToString
            ' The ledger name is put straight into the LEDGERNAME text of the request, so it is
            ' escaped here. Each check below runs in turn, so every listed character found is
            ' handled. "&" and double quotes are escaped, and each listed accented letter
            ' becomes an XML numeric character reference.
            If Ledger.Contains("&") Then
                ' The ampersand must be replaced before the accented letters, because their
                ' references start with "&"; done afterwards, "&#194;" would turn into
                ' "&amp;#194;".
                Try
                    Ledger = Ledger.Replace("&", "&amp;")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("""") Then
                Try
                    Ledger = Ledger.Replace("""", "&quot;")
                Catch ex As Exception

                End Try
            End If
            ' Each check replaces every occurrence of its letter, so a name such as "Ôak Ôak"
            ' becomes "&#212;ak &#212;ak".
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
            ' The request asks for the Ledger Vouchers report of this one ledger in XML, and sets
            ' its options and the date range through ADD lines in the TDL message; any error in
            ' this block shows a message and moves on to the next ledger.
            Try
                ' Day, month and year are joined without zero padding, so day 5 of month 3 is
                ' written as "5/3/" followed by the year; SVFROMDATE takes the start picker and
                ' SVTODATE the end picker in the same order.
                RequestXML = "<ENVELOPE>" & "<HEADER>" & "<VERSION>1</VERSION>" & "<TALLYREQUEST>Export</TALLYREQUEST>" & "<TYPE>Data</TYPE>" & "<ID>Ledger Vouchers</ID>" & "</HEADER>" & "<BODY>" & "<DESC>" & "<STATICVARIABLES>" & "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & "<LEDGERNAME>" & Ledger & "</LEDGERNAME>" & "</STATICVARIABLES>" & "<TDL>" & "<TDLMESSAGE>" & "<REPORT NAME=""Ledger Vouchers"" ISMODIFY=""Yes"">" & "<ADD>" & " SET:ExplodeVNum :""Yes""" & "</ADD>" & "<ADD>" & " SET: ExplodeFlag :""No""" & "</ADD>" & "<ADD>" & " SET: SVFROMDATE :""" & Dtp_StartDate_Ext.Value.Day & "/" & Dtp_StartDate_Ext.Value.Month & "/" & Dtp_StartDate_Ext.Value.Year & """" & "</ADD>" & "<ADD>" & " SET: SVTODATE :""" & Dtp_EndDate_Ext.Value.Day & "/" & Dtp_EndDate_Ext.Value.Month & "/" & Dtp_EndDate_Ext.Value.Year & """" & "</ADD>" & "<ADD>" & " SET:ExplodeNarrFlag :""No""" & "</ADD>" & "</REPORT>" & "</TDLMESSAGE>" & "</TDL>" & "</DESC>" & "</BODY>" & "</ENVELOPE>"
                TallyResponse = Nothing
                ' Response_TallyRequest takes no arguments, and RequestXML is set just before it
                ' is called.
                TallyResponse = Response_TallyRequest()

                If Ledger.Contains("&#194;") Then
                    Try
                        TallyResponse = TallyResponse.Replace("?", "Â")
                    Catch ex As Exception

                    End Try
                    Try
                        TallyResponse = TallyResponse.Replace("�", "Â")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#264;") Then
                    Try
                        TallyResponse = TallyResponse.Replace("?", "Ĉ")
                    Catch ex As Exception

                    End Try
                    Try
                        TallyResponse = TallyResponse.Replace("�", "Ĉ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#202;") Then
                    Try
                        TallyResponse = TallyResponse.Replace("?", "Ê")
                    Catch ex As Exception

                    End Try
                    Try
                        TallyResponse = TallyResponse.Replace("�", "Ê")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#284;") Then
                    Try
                        TallyResponse = TallyResponse.Replace("?", "Ĝ")
                    Catch ex As Exception

                    End Try
                    Try
                        TallyResponse = TallyResponse.Replace("�", "Ĝ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#292;") Then
                    Try
                        TallyResponse = TallyResponse.Replace("?", "Ĥ")
                    Catch ex As Exception

                    End Try
                    Try
                        TallyResponse = TallyResponse.Replace("�", "Ĥ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#206;") Then
                    Try
                        TallyResponse = TallyResponse.Replace("?", "Î")
                    Catch ex As Exception

                    End Try
                    Try
                        TallyResponse = TallyResponse.Replace("�", "Î")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#308;") Then
                    Try
                        TallyResponse = TallyResponse.Replace("?", "Ĵ")
                    Catch ex As Exception

                    End Try
                    Try
                        TallyResponse = TallyResponse.Replace("�", "Ĵ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#212;") Then
                    Try
                        TallyResponse = TallyResponse.Replace("?", "Ô")
                    Catch ex As Exception

                    End Try
                    Try
                        TallyResponse = TallyResponse.Replace("�", "Ô")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#348;") Then
                    Try
                        TallyResponse = TallyResponse.Replace("?", "Ŝ")
                    Catch ex As Exception

                    End Try
                    Try
                        TallyResponse = TallyResponse.Replace("�", "Ŝ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#219;") Then
                    Try
                        TallyResponse = TallyResponse.Replace("?", "Û")
                    Catch ex As Exception

                    End Try
                    Try
                        TallyResponse = TallyResponse.Replace("�", "Û")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#372;") Then
                    Try
                        TallyResponse = TallyResponse.Replace("?", "Ŵ")
                    Catch ex As Exception

                    End Try
                    Try
                        TallyResponse = TallyResponse.Replace("�", "Ŵ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#374;") Then
                    Try
                        TallyResponse = TallyResponse.Replace("?", "Ŷ")
                    Catch ex As Exception

                    End Try
                    Try
                        TallyResponse = TallyResponse.Replace("�", "Ŷ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#7824;") Then
                    Try
                        TallyResponse = TallyResponse.Replace("?", "Ẑ")
                    Catch ex As Exception

                    End Try
                    Try
                        TallyResponse = TallyResponse.Replace("�", "Ẑ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#226;") Then
                    Try
                        TallyResponse = TallyResponse.Replace("?", "â")
                    Catch ex As Exception

                    End Try
                    Try
                        TallyResponse = TallyResponse.Replace("�", "â")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#265;") Then
                    Try
                        TallyResponse = TallyResponse.Replace("?", "ĉ")
                    Catch ex As Exception

                    End Try
                    Try
                        TallyResponse = TallyResponse.Replace("�", "ĉ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#234;") Then
                    Try
                        TallyResponse = TallyResponse.Replace("?", "ê")
                    Catch ex As Exception

                    End Try
                    Try
                        TallyResponse = TallyResponse.Replace("�", "ê")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#285;") Then
                    Try
                        TallyResponse = TallyResponse.Replace("?", "ĝ")
                    Catch ex As Exception

                    End Try
                    Try
                        TallyResponse = TallyResponse.Replace("�", "ĝ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#293;") Then
                    Try
                        TallyResponse = TallyResponse.Replace("?", "ĥ")
                    Catch ex As Exception

                    End Try
                    Try
                        TallyResponse = TallyResponse.Replace("�", "ĥ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#238;") Then
                    Try
                        TallyResponse = TallyResponse.Replace("?", "î")
                    Catch ex As Exception

                    End Try
                    Try
                        TallyResponse = TallyResponse.Replace("�", "î")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#309;") Then
                    Try
                        TallyResponse = TallyResponse.Replace("?", "ĵ")
                    Catch ex As Exception

                    End Try
                    Try
                        TallyResponse = TallyResponse.Replace("�", "ĵ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#244;") Then
                    Try
                        TallyResponse = TallyResponse.Replace("?", "ô")
                    Catch ex As Exception

                    End Try
                    Try
                        TallyResponse = TallyResponse.Replace("�", "ô")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#349;") Then
                    Try
                        TallyResponse = TallyResponse.Replace("?", "ŝ")
                    Catch ex As Exception

                    End Try
                    Try
                        TallyResponse = TallyResponse.Replace("�", "ŝ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#251;") Then
                    Try
                        TallyResponse = TallyResponse.Replace("?", "û")
                    Catch ex As Exception

                    End Try
                    Try
                        TallyResponse = TallyResponse.Replace("�", "û")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#373;") Then
                    Try
                        TallyResponse = TallyResponse.Replace("?", "ŵ")
                    Catch ex As Exception

                    End Try
                    Try
                        TallyResponse = TallyResponse.Replace("�", "ŵ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#375;") Then
                    Try
                        TallyResponse = TallyResponse.Replace("?", "ŷ")
                    Catch ex As Exception

                    End Try
                    Try
                        TallyResponse = TallyResponse.Replace("�", "ŷ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#7825;") Then
                    Try
                        TallyResponse = TallyResponse.Replace("?", "ẑ")
                    Catch ex As Exception

                    End Try
                    Try
                        TallyResponse = TallyResponse.Replace("�", "ẑ")
                    Catch ex As Exception

                    End Try
                Else
                    ' When the name has none of the listed letters, every "?" is removed from the
                    ' reply rather than replaced, and U+FFFD characters are left as they are.
                    TallyResponse = TallyResponse.Replace("?", "")
                End If
                ' An empty envelope means this ledger has no vouchers. Validation is set to "Yes"
                ' and Continue For skips parsing and the grid, so this ledger adds no rows.
                If TallyResponse.Contains("<ENVELOPE></ENVELOPE>") Then
                    Validation = "Yes"
                    Continue For
                Else
                    ' A non-empty reply sets Validation back to "No", so after the loop the field
                    ' holds the result of the last ledger that reached this check.
                    Validation = "No"
                End If

                Try
                    HttpReplace()
                Catch ex As Exception

                End Try

            Catch ex As Exception
                ' This is reached when the request or the reply repair raises, including when the
                ' reply is Nothing, because Replace or Contains on Nothing raises. Screen updating
                ' is turned back on so the message is seen, and Continue For moves on to the next
                ' ledger.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                System.Windows.Forms.MessageBox.Show("No response received from Tally", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                EndProgressBar()
                Continue For
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            Dim XMLStr As String = Nothing
            XMLStr = RTxt_XML.Text
            XMLStr = TallyResponse
            ' The reply text is put on the clipboard only when it is not empty; the clipboard is
            ' cleared again once the text has been cleaned.
            If Not String.IsNullOrEmpty(XMLStr) Then Clipboard.SetText(XMLStr)
            ' Worksheets.Add places the new sheet after the active one and makes it active.
            ' Nothing in between changes the active sheet, so the ActiveSheet.Delete further down
            ' removes this same temporary sheet.
            Dim sheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Try

                Try
                    ' Carriage returns and line feeds become spaces, so the whole reply is on one
                    ' line and the fixed-spacing pattern below can match across what were line
                    ' breaks.
                    XMLStr = XMLStr.Replace(vbCr, " ")
                Catch ex As Exception

                End Try
                Try
                    XMLStr = XMLStr.Replace(vbLf, " ")
                Catch ex As Exception

                End Try
                ' Grid rows are counted from DSPVCHDATE elements, so an empty date element is
                ' removed here and produces no row.
                If XMLStr.Contains("<DSPVCHDATE></DSPVCHDATE>") Then
                    XMLStr = XMLStr.Replace("<DSPVCHDATE></DSPVCHDATE>", "")
                End If
                If XMLStr.Contains("</DSPVCHCRAMT>") Then
                    ' An empty VCHLEDNARREXPLOSION element is added after every closing
                    ' DSPVCHCRAMT. For example, "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>x" first
                    ' becomes "</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>
                    ' <VCHLEDNARREXPLOSION>x", and the next check turns it back.
                    XMLStr = XMLStr.Replace("</DSPVCHCRAMT>", "</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>")
                End If
                ' Where a narration element already followed the credit amount after exactly six
                ' spaces, the empty element added above is taken out again, so that entry keeps
                ' only its own; any other spacing leaves both elements in place.
                If XMLStr.Contains("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>") Then
                    XMLStr = XMLStr.Replace("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>", "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>")
                End If
            Catch ex As Exception

            End Try
            ' The cleaned text becomes the reply again; every double quote in it is then removed
            ' and the surrounding whitespace trimmed.
            TallyResponse = XMLStr
            Try
                TallyResponse = (TallyResponse.Replace("""", "")).Trim
            Catch ex As Exception

            End Try
            Try
                Clipboard.Clear()
            Catch ex As Exception

            End Try
            Try
                ' Alerts are switched off again just before the temporary sheet is deleted, so the
                ' deletion runs without a confirmation prompt.
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ActiveSheet.Delete
            Catch ex As Exception

            End Try
            EndProgressBar()
            ' Ledger is still in its escaped form here, so a name containing "&" appears as
            ' "&amp;" in this message.
            WINCER_PF.processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")

            ' In Visual Basic, a String compared with Nothing is equal when it is Nothing or
            ' empty, so both cases take this branch and skip the entity removal; the result of
            ' that comparison is then compared with True.
            If TallyResponse = Nothing = True Then
                EndProgressBar()

            Else
                Try
                    Dim input As String = TallyResponse
                    ' Encoded CR/LF and &quot; entities are removed from the text, not just
                    ' decoded.
                    Dim pattern2 As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    Dim replacement As String = ""
                    Dim output As String = pattern2.Replace(input, replacement)
                    TallyResponse = output

                Catch ex As Exception

                End Try
            End If
            Try
                ' Chr(5) is a control character that XML 1.0 does not allow, so XmlDocument would
                ' reject text containing it; each one becomes a space.
                TallyResponse = TallyResponse.Replace(Chr(5), " ")
            Catch ex As Exception

            End Try
            Try
                Dim XmlDoc As New XmlDocument
                Try


                    ' Loading straight from the text is tried first. If that raises, the text is
                    ' passed to GetNewXMLFile and the document is loaded from test_Db.XML under
                    ' pfFolderPath. If that load also raises, the outer handler only ends the
                    ' progress bar and this ledger adds no rows.
                    XmlDoc.Load(New StringReader(TallyResponse))
                Catch ex As Exception
                    GetNewXMLFile(TallyResponse)
                    XmlDoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try
                Try
                    TallyResponse = TallyResponse.Replace("&amp:", "&")
                Catch ex As Exception

                End Try

                ' The absolute path "/ENVELOPE" matches only the root element, and only when it is
                ' named ENVELOPE, so the loop below runs once or not at all.
                Dim XmlNodes = XmlDoc.DocumentElement.SelectNodes("/ENVELOPE")
                Dim VCHSUMM_EXP_DSPVCHDATE As String = Nothing
                ' These lists are created inside the ledger loop, so each ledger starts with empty
                ' lists; grid row i takes the i-th entry of each list.
                Dim VCHSUMM_EXP_DSPVCHDATE_List As New ArrayList
                Dim VCHSUMM_EXP_DSPVCHLEDACCOUNT As String = Nothing
                Dim VCHSUMM_EXP_DSPVCHLEDACCOUNT_List As New ArrayList
                Dim VCHSUMM_EXP_DSPVCHTYPE As String = Nothing
                Dim VCHSUMM_EXP_DSPVCHTYPE_List As New ArrayList
                Dim VCHSUMM_EXP_DSPEXPLVCHNUMBER As String = Nothing
                Dim VCHSUMM_EXP_DSPEXPLVCHNUMBER_List As New ArrayList
                Dim VCHSUMM_EXP_DSPVCHDRAMT As String = Nothing
                Dim VCHSUMM_EXP_DSPVCHDRAMT_List As New ArrayList
                Dim VCHSUMM_EXP_DSPVCHCRAMT As String = Nothing
                Dim VCHSUMM_EXP_DSPVCHCRAMT_List As New ArrayList
                For Each EnvelopeNode As XmlNode In XmlNodes
                    EndRow = 0
                    Dim DSpVCHDATE As XmlNodeList
                    DSpVCHDATE = EnvelopeNode.SelectNodes("DSPVCHDATE")
                    For Each DateNode As XmlNode In DSpVCHDATE
                        Try
                            VCHSUMM_EXP_DSPVCHDATE = DateNode.InnerText
                            ' Each date is wrapped as CDate('...') text; once the data is on the
                            ' sheet the wrapper is removed from column A, leaving only the date
                            ' text.
                            VCHSUMM_EXP_DSPVCHDATE = "CDate('" & VCHSUMM_EXP_DSPVCHDATE & "')"
                            VCHSUMM_EXP_DSPVCHDATE_List.Add(VCHSUMM_EXP_DSPVCHDATE)
                        Catch ex As Exception

                        End Try
                    Next
                    Dim DSpVCHLEDACCOUNT As XmlNodeList
                    DSpVCHLEDACCOUNT = EnvelopeNode.SelectNodes("DSPVCHLEDACCOUNT")
                    For Each LedAccountNode As XmlNode In DSpVCHLEDACCOUNT
                        Try
                            VCHSUMM_EXP_DSPVCHLEDACCOUNT = LedAccountNode.InnerText
                            VCHSUMM_EXP_DSPVCHLEDACCOUNT_List.Add(VCHSUMM_EXP_DSPVCHLEDACCOUNT)
                        Catch ex As Exception

                        End Try
                    Next
                    Dim DSpVCHTYPE As XmlNodeList
                    DSpVCHTYPE = EnvelopeNode.SelectNodes("DSPVCHTYPE")
                    For Each VchTypeNode As XmlNode In DSpVCHTYPE
                        Try
                            ' An empty voucher type is stored as "-", so the row is not treated as
                            ' blank when rows with an empty column D are deleted later.
                            If VchTypeNode.InnerText <> "" Then
                                VCHSUMM_EXP_DSPVCHTYPE = VchTypeNode.InnerText
                            Else
                                VCHSUMM_EXP_DSPVCHTYPE = "-"
                            End If
                            VCHSUMM_EXP_DSPVCHTYPE_List.Add(VCHSUMM_EXP_DSPVCHTYPE)
                        Catch ex As Exception

                        End Try

                    Next


                    Dim DSpEXPLVCHNUMBER As XmlNodeList
                    DSpEXPLVCHNUMBER = EnvelopeNode.SelectNodes("DSPEXPLVCHNUMBER")
                    For Each VchNumberNode As XmlNode In DSpEXPLVCHNUMBER
                        Try
                            If VchNumberNode.InnerText <> "" Then
                                VCHSUMM_EXP_DSPEXPLVCHNUMBER = VchNumberNode.InnerText
                                ' The number loses its first six characters, is trimmed, and then
                                ' loses its last character. For example, "abcdefNo 42x " becomes
                                ' "No 42x " and then "No 42". If the text is shorter than six
                                ' characters, or only spaces follow them, a Remove call raises and
                                ' the catch skips the Add, so this list has one entry fewer than
                                ' the dates.
                                VCHSUMM_EXP_DSPEXPLVCHNUMBER = VCHSUMM_EXP_DSPEXPLVCHNUMBER.Remove(0, 6)
                                VCHSUMM_EXP_DSPEXPLVCHNUMBER = VCHSUMM_EXP_DSPEXPLVCHNUMBER.Trim.Remove(VCHSUMM_EXP_DSPEXPLVCHNUMBER.Trim.Length - 1)
                            Else
                                ' An empty voucher number is stored as "-" in the same way as an
                                ' empty voucher type.
                                VCHSUMM_EXP_DSPEXPLVCHNUMBER = "-"
                            End If
                            VCHSUMM_EXP_DSPEXPLVCHNUMBER_List.Add(VCHSUMM_EXP_DSPEXPLVCHNUMBER)
                        Catch ex As Exception

                        End Try

                    Next

                    Dim DSpVCHDRAMT As XmlNodeList
                    DSpVCHDRAMT = EnvelopeNode.SelectNodes("DSPVCHDRAMT")
                    For Each DrAmtNode As XmlNode In DSpVCHDRAMT
                        Try
                            VCHSUMM_EXP_DSPVCHDRAMT = DrAmtNode.InnerText
                            ' Every hyphen is removed from the debit text, so a leading minus is
                            ' dropped and "-1,250.00" is stored as "1,250.00"; credit amounts are
                            ' stored as received.
                            VCHSUMM_EXP_DSPVCHDRAMT = VCHSUMM_EXP_DSPVCHDRAMT.Replace("-", "")
                            VCHSUMM_EXP_DSPVCHDRAMT_List.Add(VCHSUMM_EXP_DSPVCHDRAMT)
                        Catch ex As Exception

                        End Try

                    Next

                    Dim DSpVCHCRAMT As XmlNodeList
                    DSpVCHCRAMT = EnvelopeNode.SelectNodes("DSPVCHCRAMT")
                    For Each CrAmtNode As XmlNode In DSpVCHCRAMT
                        Try
                            VCHSUMM_EXP_DSPVCHCRAMT = CrAmtNode.InnerText
                            VCHSUMM_EXP_DSPVCHCRAMT_List.Add(VCHSUMM_EXP_DSPVCHCRAMT)
                        Catch ex As Exception

                        End Try

                    Next



                    ' One row is added for each DSPVCHDATE node. Each cell is filled in its own
                    ' Try, so when a list is shorter than the date count only that cell stays
                    ' empty and the row is still added. Cells 0 to 6 end up in sheet columns A to
                    ' G.
                    For RowIndex = 0 To DSpVCHDATE.Count - 1
                        DGV_LedVch_Summary.Rows.Add()
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(0).Value = VCHSUMM_EXP_DSPVCHDATE_List(RowIndex)
                        Catch ex As Exception

                        End Try
                        Try
                            ' Character references such as "&amp;" and "&#194;" are turned back for display.
                            Ledger = System.Net.WebUtility.HtmlDecode(Ledger)
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(1).Value = Ledger
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(2).Value = VCHSUMM_EXP_DSPVCHLEDACCOUNT_List(RowIndex)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(3).Value = VCHSUMM_EXP_DSPVCHTYPE_List(RowIndex)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(4).Value = VCHSUMM_EXP_DSPEXPLVCHNUMBER_List(RowIndex)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(5).Value = VCHSUMM_EXP_DSPVCHDRAMT_List(RowIndex)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(6).Value = VCHSUMM_EXP_DSPVCHCRAMT_List(RowIndex)
                        Catch ex As Exception

                        End Try
                    Next

                Next


            Catch ex As Exception
                EndProgressBar()

            End Try

        Next

        ' GFName is set before both branches below, so it holds this report name whether or not
        ' any rows were found.
        GFName = "FixedAssets4AddtValue"

        ' With no rows, a single sheet showing "No Records Found" is written and Exit Sub ends the
        ' method. This skips header freezing, filtering and the Amount steps, which run only if
        ' something in this block raises.
        If Me.DGV_LedVch_Summary.RowCount = 0 Then

            Try
                Dim sheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim SheetName As String = "FixedAssets4AddtValue"

                Try
                    ' ListOfSheetNames supplies the name given to the sheet; if the call or the
                    ' rename raises, the sheet keeps the name Excel gave it.
                    SheetFileName = ListOfSheetNames(SheetName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
                Catch ex As Exception

                End Try

                ' The whole sheet is selected and cleared, so the bold setting below applies to
                ' that whole selection, not only to A1.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                Globals.ThisAddIn.Application.Selection.ClearContents()

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "No Records Found"
                Globals.ThisAddIn.Application.Selection.Font.Bold = True
                Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                Exit Sub

            Catch ex As Exception

            End Try

        Else
            ' The grid has rows here, so Validation is reset before the sheet is built.
            Validation = "No"

            ' The added sheet becomes active, and every later ActiveSheet call in this branch acts
            ' on it.
            Dim ws As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim SheetName As String = "FixedAssets4AddtValue"
            Try
                SheetFileName = ListOfSheetNames(SheetName)
                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
            Catch ex As Exception

            End Try
            Try
                Delimiters()
            Catch ex As Exception

            End Try

            Dim i As Integer = 0
            ' Row 1 receives each grid column's header text in order, starting at column A.
            For i = 0 To Me.DGV_LedVch_Summary.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = Me.DGV_LedVch_Summary.Columns.Item(i).HeaderText.ToString()
            Next

            Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            ' Missing.Value stands for an omitted optional argument, so Range receives only its
            ' first cell.
            Dim misValue As Object = System.Reflection.Missing.Value
            Dim ObjDStartRow As Object

            ObjDStartRow = xlWorkSheet
            ObjDStartRow.Range("A1", misValue).EntireRow.Font.Bold = True

            ' Header text is left out of the copy because row 1 already holds the headers. The
            ' grid's copy is tab-separated Unicode text, which Excel's paste splits into one cell
            ' per column.
            DGV_LedVch_Summary.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText


            DGV_LedVch_Summary.SelectAll()
            Dim dataObj3 As DataObject
            dataObj3 = DGV_LedVch_Summary.GetClipboardContent()
            Dim aryObj2 As String
            aryObj2 = TryCast(dataObj3.GetData(DataFormats.UnicodeText), String)
            Clipboard.SetText(aryObj2, TextDataFormat.UnicodeText)

            ' The target starts at A2 and spans RowCount rows, ending in the column letter that
            ' ConvertToLetter returns for the column count; with 120 grid rows it runs from row 2
            ' to row 121.
            ObjDStartRow.Range("A2:" & ConvertToLetter(DGV_LedVch_Summary.ColumnCount) & (DGV_LedVch_Summary.RowCount + 1), misValue).Select()
            ObjDStartRow.Paste()
            Clipboard.Clear()
            ObjDStartRow = Nothing
            releaseObject1(xlWorkSheet)

            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit


            ' The used range is first aligned top and left; row 1 is then centred and bold, and
            ' later steps set the alignment of each column again.
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = excel.XlHAlign.xlHAlignLeft

            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            ' Freezing panes while row 2 is selected keeps row 1 visible when scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

            ' Any used column wider than 80 is capped at 80 with wrapping on, so long names wrap
            ' instead of widening the sheet.
            For iColCount2 = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, iColCount2 + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, iColCount2 + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, iColCount2 + 1).select()
            Next

        End If

        FreezeHeaderRow()

        ' The first branch wraps the removal of the date wrapper in a Try and stops there. In the
        ' second branch the same removal runs outside any Try and is followed by column naming,
        ' alignment, styles, row deletion and sorting.
        If Me.DGV_LedVch_Summary.RowCount = 0 Or Validation = "Yes" Then
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False

                Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
                ' Partial matching removes the "CDate('" prefix and then the "')" suffix from
                ' every cell in column A, so "CDate('x')" ends as "x".
                Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder _
                    :=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)


                Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder _
                    :=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

            Catch ex As Exception

            End Try
        Else
            Globals.ThisAddIn.Application.DisplayAlerts = False

            Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
            Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder _
                :=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)


            Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder _
                :=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Try
                HormoniseColName()
            Catch ex As Exception

            End Try

            Try
                ' Selection.AutoFilter with no arguments switches filtering on or off for the
                ' region around A1, so the later call before the amount filters switches it again.
                Globals.ThisAddIn.Application.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.AutoFilter
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Try

                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()

                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                ' Column A is aligned right, B and C left, D through F right, and G left;
                ' selecting a row's cells and then EntireColumn applies each setting to the whole
                ' columns.
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Range("D2:F2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").EntireColumn.Select()


                ' The debit and credit columns F and G take the built-in Comma style.
                Globals.ThisAddIn.Application.Selection.Style = "Comma"

            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try
            Try
                ' Every row whose column D (voucher type) is blank is deleted. SpecialCells raises
                ' when there are no blank cells, and the catch turns that case into no change.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("D").SpecialCells(XlCellType.xlCellTypeBlanks).EntireRow.Delete
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try


            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").select()

                ' The sort runs on the sheet named by LedgerName1, keyed on date, then voucher
                ' type, then voucher number, with row 1 treated as the header.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Clear()
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("A2:A1048576"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("D2:D1048576"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("E2:E1048576"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort
                    .SetRange(Globals.ThisAddIn.Application.Range("A1:XFD1048576"))
                    .Header = XlYesNoGuess.xlYes
                    .MatchCase = False
                    .Orientation = excel.Constants.xlBoth
                    .SortMethod = XlSortMethod.xlPinYin
                    .Apply()
                End With
            Catch ex As Exception

            End Try
            Try
                ' The fallback file from the parsing step is removed on this path when it exists.
                If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try

        End If


        ' EndRow is the number of used rows on the active sheet, header included, and it sets the
        ' bottom row of the filter ranges below.
        EndRow = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.rows.Count
        Try

            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

            Globals.ThisAddIn.Application.Selection.AutoFilter
            Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & EndRow & "" & "").Select()
            ' Field 6 is column F, the debit column, and the criterion "=" shows only rows with a
            ' blank debit. With the filter on, deleting the selected rows 2 to EndRow removes only
            ' the visible rows, so blank-debit rows go and ShowAllData brings back the rest.
            Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$G$" & EndRow & "" & "").AutoFilter(Field:=6, Criteria1:="=")

            Globals.ThisAddIn.Application.Selection.Delete(Shift:=XlDirection.xlUp)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.ActiveSheet.ShowAllData()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.DisplayAlerts = False
            ' The workbook is saved to its current file between the two filter passes.
            Globals.ThisAddIn.Application.ActiveWorkbook.Save()
            ' Rng1 is read after the first deletion, so the second filter's range reflects the
            ' shortened data.
            Dim Rng1 As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.rows.Count

            Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & EndRow & "" & "").Select()
            ' Debits under 5000 are filtered and deleted the same way. For example, a row with a
            ' debit of 4,999.00 is removed and a row with 5,000.00 stays, because the criterion is
            ' strictly less than 5000.
            Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$G$" & Rng1 & "" & "").AutoFilter(Field:=6, Criteria1:="<5000", Operator:=XlAutoFilterOperator.xlAnd)

            Globals.ThisAddIn.Application.Selection.Delete(Shift:=XlDirection.xlUp)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.ActiveSheet.ShowAllData()
            ' Only rows with a debit are left, so credit column G is removed and F's header
            ' becomes "Amount", leaving the sheet with columns A to F.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("G:G").Delete
            Globals.ThisAddIn.Application.ActiveSheet.Range("F1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Amount"
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        Catch ex As Exception

        End Try



    End Sub

#End Region

End Class
