' Builds a worksheet of cash-linked voucher rows for each ledger name in
' Ary_FixedAssetsSoldDuringYearLedgers. For each ledger it escapes the name for XML and sends a
' Ledger Vouchers export request for the picked date range through Response_TallyRequest. It then
' cleans the reply text and reads its flat voucher elements into parallel lists matched by
' position. Rows whose counter account is cash, or every row when the ledger itself is named cash,
' are added to DGV_LedVch_Summary. After the last ledger the grid is pasted through the clipboard
' into a new sheet of the active workbook and then formatted, filtered and sorted, or a sheet
' reading "No Records Found" is made. The form fields Ledger, RequestXML and Validation carry
' state from step to step, and rows build up in the grid across ledgers.
Imports System.Data.OleDb
Imports System.Drawing.Text
Imports System.IO
Imports System.Management.Instrumentation
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports System.Xml
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop.Excel.XlEnableSelection
Imports Microsoft.Office.Interop.Excel.XlBorderWeight

Partial Public Class Frm_LedgerScrutiny_3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs every ledger through request, clean-up and parsing, and each ledger's rows are appended
    ''' to the same grid. The workbook output is written once, after the loop, so a failure on one
    ''' ledger only drops that ledger's rows.
    ''' </summary>
    Private Sub FixedAssetsHavingCash4LedgerOption()
        ' Screen updating and alerts stay off for the whole run, so the many sheet adds, deletes
        ' and selections below neither redraw nor stop on confirmation prompts such as the one
        ' Excel raises on sheet deletion.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        ' The data source is cleared first because DataGridView.Rows.Clear throws while the grid
        ' is data-bound; rows are added by hand further down.
        DGV_LedVch_Summary.DataSource = Nothing

        DGV_LedVch_Summary.Rows.Clear()
        STartProgressBar()
        Dim responseString As String = Nothing
        RequestXML = Nothing
        ' Each item is a ledger name. Ledger is a form-level field, so it holds the escaped form
        ' of the name from here until the first row of this ledger is written.
        For Each especialDate As Object In Ary_FixedAssetsSoldDuringYearLedgers
            Ledger = especialDate.ToString
#Region "Escaping the & and double quotes"

            ' Each check below runs in turn, so every listed character found is rewritten.
            If Ledger.Contains("&") Then
                Try
                    ' The ampersand is escaped before anything else, so the "&" inside entities
                    ' added later is not escaped a second time. Example: "A&B" becomes "A&amp;B";
                    ' if quotes went first, "&quot;" would turn into "&amp;quot;".
                    Ledger = Ledger.Replace("&", "&amp;")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("""") Then
                Try
                    ' Double quotes are sent as "&quot;", so the ledger is requested under its
                    ' whole name.
                    Ledger = Ledger.Replace("""", "&quot;")
                Catch ex As Exception

                End Try
            End If
            ' Each circumflex letter, upper and lower case, is replaced by its numeric character
            ' reference, e.g. "ô" becomes "&#244;", so the request text carries only plain
            ' characters for these letters. The reply fix-up further down looks for these same
            ' references in Ledger.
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
                ' This Else belongs only to the last check, so it has no effect on the other
                ' replacements.
                Ledger = Ledger
            End If
            ' Angle brackets are escaped last; their "&lt;" and "&gt;" are not touched by the
            ' ampersand step, which has already run.
            Ledger = Ledger.Replace("<", "&lt;").Replace(">", "&gt;")

#End Region
            Try
                ' RequestXML is a form-level field set here just before Response_TallyRequest is
                ' called with no arguments. Dates go out as day/month/year with no zero padding,
                ' so a picker on the fifth day of the fourth month gives "5/4/" followed by the
                ' year.
                RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Ledger Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><LEDGERNAME>" & Ledger & "</LEDGERNAME></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Ledger Vouchers"" ISMODIFY=""Yes""><ADD> SET:ExplodeVNum :""Yes""</ADD><ADD> SET: ExplodeFlag :""No""</ADD><ADD> SET: SVFROMDATE :""" & Dtp_StartDate_Ext.Value.Day & "/" & Dtp_StartDate_Ext.Value.Month & "/" & Dtp_StartDate_Ext.Value.Year & """</ADD><ADD> SET: SVTODATE :""" & Dtp_EndDate_Ext.Value.Day & "/" & Dtp_EndDate_Ext.Value.Month & "/" & Dtp_EndDate_Ext.Value.Year & """</ADD><ADD> SET:ExplodeNarrFlag :""No""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"

                responseString = Nothing
                ' The reply is a single string; if the call throws, the outer Catch shows a
                ' message and the loop moves on to the next ledger.
                responseString = Response_TallyRequest()
                ' Only the first reference found in this order picks the letter. Every "?" and
                ' every replacement mark in the whole reply then becomes that one letter. Example:
                ' for a name holding "&#244;", each "?" in the reply becomes "ô", so a name with
                ' two different accented letters gets only one of them restored.
                If Ledger.Contains("&#194;") Then
                    Try
                        responseString = responseString.Replace("?", "Â")
                    Catch ex As Exception

                    End Try
                    Try
                        responseString = responseString.Replace("�", "Â")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#264;") Then
                    Try
                        responseString = responseString.Replace("?", "Ĉ")
                    Catch ex As Exception

                    End Try
                    Try
                        responseString = responseString.Replace("�", "Ĉ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#202;") Then
                    Try
                        responseString = responseString.Replace("?", "Ê")
                    Catch ex As Exception

                    End Try
                    Try
                        responseString = responseString.Replace("�", "Ê")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#284;") Then
                    Try
                        responseString = responseString.Replace("?", "Ĝ")
                    Catch ex As Exception

                    End Try
                    Try
                        responseString = responseString.Replace("�", "Ĝ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#292;") Then
                    Try
                        responseString = responseString.Replace("?", "Ĥ")
                    Catch ex As Exception

                    End Try
                    Try
                        responseString = responseString.Replace("�", "Ĥ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#206;") Then
                    Try
                        responseString = responseString.Replace("?", "Î")
                    Catch ex As Exception

                    End Try
                    Try
                        responseString = responseString.Replace("�", "Î")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#308;") Then
                    Try
                        responseString = responseString.Replace("?", "Ĵ")
                    Catch ex As Exception

                    End Try
                    Try
                        responseString = responseString.Replace("�", "Ĵ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#212;") Then
                    Try
                        responseString = responseString.Replace("?", "Ô")
                    Catch ex As Exception

                    End Try
                    Try
                        responseString = responseString.Replace("�", "Ô")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#348;") Then
                    Try
                        responseString = responseString.Replace("?", "Ŝ")
                    Catch ex As Exception

                    End Try
                    Try
                        responseString = responseString.Replace("�", "Ŝ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#219;") Then
                    Try
                        responseString = responseString.Replace("?", "Û")
                    Catch ex As Exception

                    End Try
                    Try
                        responseString = responseString.Replace("�", "Û")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#372;") Then
                    Try
                        responseString = responseString.Replace("?", "Ŵ")
                    Catch ex As Exception

                    End Try
                    Try
                        responseString = responseString.Replace("�", "Ŵ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#374;") Then
                    Try
                        responseString = responseString.Replace("?", "Ŷ")
                    Catch ex As Exception

                    End Try
                    Try
                        responseString = responseString.Replace("�", "Ŷ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#7824;") Then
                    Try
                        responseString = responseString.Replace("?", "Ẑ")
                    Catch ex As Exception

                    End Try
                    Try
                        responseString = responseString.Replace("�", "Ẑ")
                    Catch ex As Exception

                    End Try

                ElseIf Ledger.Contains("&#226;") Then
                    Try
                        responseString = responseString.Replace("?", "â")
                    Catch ex As Exception

                    End Try
                    Try
                        responseString = responseString.Replace("�", "â")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#265;") Then
                    Try
                        responseString = responseString.Replace("?", "ĉ")
                    Catch ex As Exception

                    End Try
                    Try
                        responseString = responseString.Replace("�", "ĉ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#234;") Then
                    Try
                        responseString = responseString.Replace("?", "ê")
                    Catch ex As Exception

                    End Try
                    Try
                        responseString = responseString.Replace("�", "ê")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#285;") Then
                    Try
                        responseString = responseString.Replace("?", "ĝ")
                    Catch ex As Exception

                    End Try
                    Try
                        responseString = responseString.Replace("�", "ĝ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#293;") Then
                    Try
                        responseString = responseString.Replace("?", "ĥ")
                    Catch ex As Exception

                    End Try
                    Try
                        responseString = responseString.Replace("�", "ĥ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#238;") Then
                    Try
                        responseString = responseString.Replace("?", "î")
                    Catch ex As Exception

                    End Try
                    Try
                        responseString = responseString.Replace("�", "î")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#309;") Then
                    Try
                        responseString = responseString.Replace("?", "ĵ")
                    Catch ex As Exception

                    End Try
                    Try
                        responseString = responseString.Replace("�", "ĵ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#244;") Then
                    Try
                        responseString = responseString.Replace("?", "ô")
                    Catch ex As Exception

                    End Try
                    Try
                        responseString = responseString.Replace("�", "ô")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#349;") Then
                    Try
                        responseString = responseString.Replace("?", "ŝ")
                    Catch ex As Exception

                    End Try
                    Try
                        responseString = responseString.Replace("�", "ŝ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#251;") Then
                    Try
                        responseString = responseString.Replace("?", "û")
                    Catch ex As Exception

                    End Try
                    Try
                        responseString = responseString.Replace("�", "û")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#373;") Then
                    Try
                        responseString = responseString.Replace("?", "ŵ")
                    Catch ex As Exception

                    End Try
                    Try
                        responseString = responseString.Replace("�", "ŵ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#375;") Then
                    Try
                        responseString = responseString.Replace("?", "ŷ")
                    Catch ex As Exception

                    End Try
                    Try
                        responseString = responseString.Replace("�", "ŷ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#7825;") Then
                    Try
                        responseString = responseString.Replace("?", "ẑ")
                    Catch ex As Exception

                    End Try
                    Try
                        responseString = responseString.Replace("�", "ẑ")
                    Catch ex As Exception

                    End Try
                Else
                    ' With no accented letter in the name, every "?" is removed from the reply.
                    responseString = responseString.Replace("?", "")
                End If

                ' An empty envelope means the ledger returned nothing. Validation is set to "Yes"
                ' and the ledger is skipped, so no sheet is added for it.
                If responseString.Contains("<ENVELOPE></ENVELOPE>") Then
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
                ' After the message the loop skips this ledger and goes on to the next one.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("No response received from Tally", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                EndProgressBar()
                Continue For
            End Try

            Try
                ' HttpReplace runs here a second time for every reply that got past the
                ' empty-envelope check, and any error it raises is ignored.
                HttpReplace()
            Catch ex As Exception

            End Try

            Dim ReX As String = Nothing
            ReX = RTxt_XML.Text
            ' From here ReX holds the reply text; the rich text box value read just before is
            ' replaced at once.
            ReX = responseString
            If Not String.IsNullOrEmpty(ReX) Then Clipboard.SetText(ReX)
            Dim xsheet
            ' Worksheets.Add makes the new sheet active. The Delete of ActiveSheet further down in
            ' this same pass removes this sheet again.
            xsheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

            Try
                Try
                    ' Carriage returns and line feeds become spaces, so the multi-space pattern
                    ' matched a few lines below lies on one line of text.
                    ReX = ReX.Replace(vbCr, " ")
                Catch ex As Exception
                End Try
                Try
                    ReX = ReX.Replace(vbLf, " ")
                Catch ex As Exception
                End Try
                ' Empty date elements are dropped before parsing, so they are not counted among
                ' the date nodes that set the row count later on.
                If ReX.Contains("<DSPVCHDATE></DSPVCHDATE>") Then ReX = ReX.Replace("<DSPVCHDATE></DSPVCHDATE>", "")
                ' An empty narration element is put after every credit amount. The next replace
                ' then removes it wherever a real narration element follows after exactly six
                ' spaces, so each credit amount ends up followed by one narration element.
                ' Different spacing leaves both in place.
                If ReX.Contains("</DSPVCHCRAMT>") Then ReX = ReX.Replace("</DSPVCHCRAMT>", "</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>")
                If ReX.Contains("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>") Then ReX = ReX.Replace("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>", "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>")
            Catch ex As Exception

            End Try

            responseString = ReX
            Try
                ' Every double quote is removed from the whole reply, not only from values, and
                ' the ends are trimmed.
                responseString = responseString.Replace("""", "").Trim
            Catch ex As Exception

            End Try

            Try
                ' This clears the text put on the clipboard a few lines up, before the grid later
                ' uses the clipboard for its own paste.
                Clipboard.Clear()
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' Deletes the sheet added earlier in this pass; DisplayAlerts is set off again so
                ' the deletion does not ask for confirmation.
                Globals.ThisAddIn.Application.ActiveSheet.Delete
            Catch ex As Exception

            End Try
            EndProgressBar()
            ' The name shown here is still in its escaped form, because "&amp;" is only turned
            ' back into "&" when rows are written.
            WINCER_PF.processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")

            ' In Visual Basic an empty string compares equal to Nothing, so an empty reply also
            ' skips the regex clean-up.
            If responseString = Nothing Then
                EndProgressBar()
            Else
                Try
                    Dim mystring As String = responseString
                    ' Removes encoded carriage returns, line feeds and quote references; the
                    ' alternatives are tried left to right, so "&#13;&#10;" goes as one match
                    ' before its parts.
                    Dim pattern As String = "&#13;&#10;|&#10;|&#13;|&quot;"
                    Dim myregex As Regex = New Regex(pattern, RegexOptions.Compiled)
                    Dim replacement As String = ""
                    Dim finalstring As String = myregex.Replace(mystring, replacement)
                    responseString = finalstring
                Catch ex As Exception

                End Try
            End If

            Try
                ' Character 5 is a control character that XML 1.0 does not allow, so it is turned
                ' into a space before the document is loaded.
                responseString = responseString.Replace(ChrW(5), " ")
            Catch ex As Exception

            End Try
            Try
                Dim xmlVariable As New XmlDocument

                Try
                    ' The reply is parsed straight from memory first. If that fails, GetNewXMLFile
                    ' is given the reply and the document is loaded from test_Db.XML under
                    ' pfFolderPath; if that load fails too, the outer Catch reports the ledger.
                    xmlVariable.Load(New StringReader(responseString))
                Catch ex As Exception
                    GetNewXMLFile(responseString)
                    xmlVariable.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try

                Try
                    responseString = responseString.Replace("&amp:", "&")
                Catch ex As Exception
                End Try

                ' The path matches only a root element named ENVELOPE. The voucher fields are read
                ' as its direct child elements, so the reply is one flat run of sibling elements,
                ' and row i is built from the i-th element of each kind.
                Dim nodeList As XmlNodeList = xmlVariable.DocumentElement.SelectNodes("/ENVELOPE")

                Dim Vch_Date As String = Nothing
                Dim Ary_VchDate As New ArrayList

                Dim Vch_LedAccount As String = Nothing
                Dim Ary_VchLedAccount As New ArrayList

                Dim Vch_Type As String = Nothing
                Dim Ary_VchType As New ArrayList

                Dim Vch_Number As String = Nothing
                Dim Ary_VchNumber As New ArrayList

                Dim Vch_DrAmount As String = Nothing
                Dim Ary_VchDrAmount As New ArrayList

                Dim Vch_CrAmount As String = Nothing
                Dim Ary_VchCrAmount As New ArrayList

                ' The six lists are declared outside this loop, so with a single ENVELOPE root
                ' each list holds one entry per matching element in document order.
                For Each nodegroup As XmlNode In nodeList
                    Dim int_Row As Integer = 0
                    Dim nodetotal As XmlNodeList = nodegroup.SelectNodes("DSPVCHDATE")
                    For Each nodet As XmlNode In nodetotal
                        Try
                            Vch_Date = nodet.InnerText
                            ' Each date is wrapped as CDate('...'). Column A of the sheet is later
                            ' stripped of "CDate('" and "')" by Excel's Replace, so only the date
                            ' text is left in the cells.
                            Vch_Date = "CDate('" & Vch_Date & "')"
                            Ary_VchDate.Add(Vch_Date)
                        Catch ex As Exception

                        End Try
                    Next
                    Dim nodetotal1 As XmlNodeList = nodegroup.SelectNodes("DSPVCHLEDACCOUNT")
                    For Each node1 As XmlNode In nodetotal1
                        Try
                            Vch_LedAccount = node1.InnerText
                            Ary_VchLedAccount.Add(Vch_LedAccount)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim nodetotal2 As XmlNodeList = nodegroup.SelectNodes("DSPVCHTYPE")
                    For Each node2 As XmlNode In nodetotal2
                        Try
                            ' An empty type is stored as "-", so the row still has a value in
                            ' column D and survives the blank-row delete near the end.
                            If node2.InnerText <> "" Then
                                Vch_Type = node2.InnerText
                            Else
                                Vch_Type = "-"
                            End If
                            Ary_VchType.Add(Vch_Type)
                        Catch ex As Exception

                        End Try
                    Next
                    Dim nodetotal3 As XmlNodeList = nodegroup.SelectNodes("DSPEXPLVCHNUMBER")
                    For Each node3 As XmlNode In nodetotal3
                        Try
                            If node3.InnerText <> "" Then
                                Vch_Number = node3.InnerText
                                ' Drops the first six characters, then trims and drops the last
                                ' character. Example: "abcdefG12H" becomes "G12H", then "G12".
                                ' Text shorter than six characters throws; the Try skips it, so no
                                ' number is added for that element.
                                Vch_Number = Vch_Number.Remove(0, 6)
                                Vch_Number = Vch_Number.Trim.Remove(Vch_Number.Trim.Length - 1)
                            Else
                                Vch_Number = "-"
                            End If
                            Ary_VchNumber.Add(Vch_Number)
                        Catch ex As Exception

                        End Try
                    Next
                    Dim nodetotal4 As XmlNodeList = nodegroup.SelectNodes("DSPVCHDRAMT")
                    For Each node4 As XmlNode In nodetotal4
                        Try
                            Vch_DrAmount = node4.InnerText
                            ' Minus signs are removed from debit amounts, e.g. "-1500.00" becomes
                            ' "1500.00"; credit amounts are kept exactly as sent.
                            Vch_DrAmount = Vch_DrAmount.Replace("-", "")
                            Ary_VchDrAmount.Add(Vch_DrAmount)
                        Catch ex As Exception

                        End Try
                    Next
                    Dim nodetotal5 As XmlNodeList = nodegroup.SelectNodes("DSPVCHCRAMT")
                    For Each node5 As XmlNode In nodetotal5
                        Try
                            Vch_CrAmount = node5.InnerText
                            Ary_VchCrAmount.Add(Vch_CrAmount)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim ledger_cash As String = Nothing
                    ' The count of date nodes sets how many rows are read from every list. A list
                    ' with fewer entries throws inside the loop, and the outer Catch names this
                    ' ledger in a message and ends it.
                    For i As Integer = 0 To nodetotal.Count - 1
                        ' Only this read is outside an inner Try. The reads of the other lists
                        ' each sit in their own Try, so a missing entry there just leaves that
                        ' cell empty.
                        ledger_cash = Ary_VchLedAccount(i).ToString
                        ' The case-insensitive test keeps a voucher when its account is "Cash" in
                        ' any case, or when the ledger itself is named cash. Example: account
                        ' "Bank" under ledger "Plant" is skipped. Ledger is still escaped on the
                        ' first row, so a name needing escaping will not match "cash" on that row.
                        If LCase(ledger_cash) <> LCase("CASH") And LCase(Ledger) <> LCase("CASH") Then Continue For

                        ' A new row is added first and then filled through RowCount - 1. Cells 0
                        ' to 6 become sheet columns A to G: date, ledger, account, type, number,
                        ' debit, credit.
                        DGV_LedVch_Summary.Rows.Add()
                        Try
                            DGV_LedVch_Summary.Rows(Me.DGV_LedVch_Summary.RowCount - 1).Cells(0).Value = Ary_VchDate(i)
                        Catch ex As Exception

                        End Try
                        Try
                            ' The ledger name is shown as listed. Before this point Ledger still
                            ' holds the escaped name, including in the progress message.
                            Ledger = especialDate.ToString
                            DGV_LedVch_Summary.Rows(Me.DGV_LedVch_Summary.RowCount - 1).Cells(1).Value = Ledger
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(Me.DGV_LedVch_Summary.RowCount - 1).Cells(2).Value = Ary_VchLedAccount(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(Me.DGV_LedVch_Summary.RowCount - 1).Cells(3).Value = Ary_VchType(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(Me.DGV_LedVch_Summary.RowCount - 1).Cells(4).Value = Ary_VchNumber(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(Me.DGV_LedVch_Summary.RowCount - 1).Cells(5).Value = Ary_VchDrAmount(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(Me.DGV_LedVch_Summary.RowCount - 1).Cells(6).Value = Ary_VchCrAmount(i)
                        Catch ex As Exception

                        End Try
                    Next
                Next
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show("Error in reading " & especialDate.ToString & " transactions: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
        Next

        ' GFName is set on both paths. The empty branch exits right after its sheet is made,
        ' unless building that sheet failed.
        GFName = "FixedAssetsHavingCash"
        If DGV_LedVch_Summary.RowCount = 0 Then
            Try
                Dim xsheet
                xsheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim s = "FixedAssetsHavingCash"
                Try
                    SheetFileName = ListOfSheetNames(s)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
                Catch ex As Exception

                End Try
                ' A1:XFD1048576 is the full grid of a modern workbook, so the new sheet is wiped
                ' before the single message is written.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                Globals.ThisAddIn.Application.Selection.ClearContents()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "No Records Found"
                Globals.ThisAddIn.Application.Selection.Font.Bold = True
                Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

            Catch ex As Exception
                ' On failure the jump lands on A1 past Exit Sub. Control then reaches End If and
                ' runs the shared tail from FreezeHeaderRow on, instead of leaving.
                GoTo A1
            End Try
            Exit Sub
A1:
        Else

            ' Validation is reset to "No" here, so on the data path the test below always takes
            ' its Else branch, which holds the full formatting and sort.
            Validation = "No"
            Dim xsheet
            Dim xlSheet
            ' Worksheets.Add activates the new sheet, so every later ActiveSheet call works on the
            ' output sheet.
            xsheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

            Dim s = "FixedAssetsHavingCash"
            Try
                ' ListOfSheetNames gives the name for the sheet. If the rename throws, the sheet
                ' keeps Excel's default name and the run goes on.
                SheetFileName = ListOfSheetNames(s)
                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
            Catch ex As Exception

            End Try
            Try
                Delimiters()
            Catch ex As Exception

            End Try
            Dim icol As Integer = 0
            For icol = 0 To DGV_LedVch_Summary.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, icol + 1) = DGV_LedVch_Summary.Columns(icol).HeaderText.ToString
            Next
            xlSheet = Globals.ThisAddIn.Application.ActiveSheet
            xlSheet.Range("A1").EntireRow.Font.Bold = True

            ' Copying without header text puts only data rows on the clipboard as tab-separated
            ' Unicode text; headers were already written into row 1 one by one.
            DGV_LedVch_Summary.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            DGV_LedVch_Summary.SelectAll()
            Dim s1 = TryCast(DGV_LedVch_Summary.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
            Clipboard.SetText(s1, TextDataFormat.UnicodeText)
            ' The paste range starts at A2 and ends on row RowCount + 1, in the column
            ' ConvertToLetter returns for the column count. With 20 grid rows the range ends on
            ' row 21.
            xlSheet.Range("A2:" & ConvertToLetter(DGV_LedVch_Summary.ColumnCount) & DGV_LedVch_Summary.RowCount + 1).Select()
            xlSheet.Paste()


            Clipboard.Clear()

            ' After this call the sheet is only reached again through ActiveSheet, never through
            ' xlSheet.
            releaseObject1(xlSheet)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            ' Row 2 is selected first, so setting FreezePanes keeps row 1 fixed while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).entirerow.font.bold = True

            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            ' After autofit, any column wider than 80 is capped at 80 and set to wrap, so long
            ' names and narrations grow down instead of across.
            For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select
            Next
        End If
        FreezeHeaderRow()

        ' The date clean-up runs on both branches. Only the Else adds column renaming, filter,
        ' alignment, number style, blank-row removal and sorting.
        If Me.DGV_LedVch_Summary.RowCount = 0 Or Validation = "Yes" Then
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
                ' Removing "CDate('" and then "')" with a partial match leaves the plain date text
                ' in column A.
                Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Catch ex As Exception

            End Try
        Else
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
            Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Try
                HormoniseColName()
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                ' AutoFilter on A1 sets filter buttons over the data block that starts at A1.
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Try

                ' Alignment by column: A date to the right, B and C names to the left, D to F
                ' type, number and debit to the right, G credit to the left.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Range("D2:F2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception

            End Try


#Region "Numberfomatting"
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").EntireColumn.Select()
                ' Columns F and G hold the debit and credit amounts, so only they get the Comma
                ' number style.
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try
#End Region
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception

            End Try
            Try
                ' Rows whose type cell in column D is blank are removed. SpecialCells throws when
                ' there are no blank cells, and the Try absorbs that.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("D").SpecialCells(XlCellType.xlCellTypeBlanks).EntireRow.Delete()
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' The sort fields are set on the sheet named LedgerName1, keyed by date in A, then
                ' type in D, then number in E, all ascending, with row 1 treated as a header.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Clear()
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("A2:A1048576"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("D2:D1048576"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("E2:E1048576"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort
                    .SetRange(Globals.ThisAddIn.Application.Range("A1:XFD1048576"))
                    .Header = XlYesNoGuess.xlYes
                    .MatchCase = False
                    .Orientation = Excel.Constants.xlBoth
                    .SortMethod = XlSortMethod.xlPinYin
                    .Apply()
                End With
            Catch ex As Exception

            End Try
            Try
                ' Removes the fallback file that may have been written when in-memory parsing
                ' failed; this runs only on the data path.
                If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try
        End If
    End Sub

End Class
