' Queries Tally one ledger at a time for the Ledger Vouchers report between the start and end date
' pickers, and turns the replies into a single Excel worksheet. For each name in
' Ary_FixedAssetsSoldDuringYearLedgers, the name is escaped into an XML envelope and sent through
' GlobalVariable1. The reply is patched as text, parsed with XmlDocument and appended row by row
' to DGV_LedVch_Summary. Once every ledger is done, the grid is copied through the clipboard onto
' a new sheet, which is then named, aligned, sorted and trimmed. The grid, the Ledger and
' Validation values and the clipboard are shared between these stages, so the order of the steps
' matters.
Imports Microsoft.Office.Interop.Excel
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices
Imports System.Drawing.Color
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Interop
Imports System.IO
Imports Microsoft.VisualBasic.FileIO
Imports System.Xml
Imports System.Windows.Forms.DataVisualization.Charting

Partial Public Class Frm_LedgerScrutiny_3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The grid is cleared once at the start, and rows from every ledger accumulate in it. The
    ''' final sheet therefore mixes all ledgers, and the ledger name in column B tells them apart.
    ''' </summary>
    Private Sub FixedAssetsSoldDuringYear4LedgerOption()
        ' Screen updating and alert dialogs are turned off so that the sheet adds, deletes and
        ' replaces below run without redraws or confirmation prompts.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' DataSource is cleared before Rows.Clear because a data-bound DataGridView does not allow
        ' its rows to be cleared. Rows are then added by hand in the parse loop.
        DGV_LedVch_Summary.DataSource = Nothing
        DGV_LedVch_Summary.Rows.Clear()
        Call GlobalVariable1.STartProgressBar() 'thread start
        ' Declared once outside the loop. Each ledger's request call overwrites it, so reply text
        ' is not carried from one ledger to the next through this variable.
        Dim Response As String = Nothing
        GlobalVariable1.RequestXML = Nothing


        ' Each element is turned into a string and stored in Ledger, which the escaping steps then
        ' rewrite. The escaped form goes into the request and into the progress message, and it is
        ' decoded only when grid rows are filled.
        For Each ledgers In Ary_FixedAssetsSoldDuringYearLedgers
            Ledger = ledgers.ToString
            ' Each check below runs in turn, so every listed character found is substituted. The
            ' reply handling after the request checks the same branches against the references
            ' written here.
            If Ledger.Contains("&") Then
                Try
                    ' The name is pasted unescaped into the XML request, so a bare & would make
                    ' the envelope malformed. Accented letters become decimal character
                    ' references, for example Â is code point 194 and is written as &#194;.
                    Ledger = Ledger.Replace("&", "&amp;")
                Catch ex As Exception
                End Try

            End If
            ' Double quotes are dropped from the name rather than escaped, so a ledger whose name
            ' contains them is requested under the shortened name.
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

            ' Everything from building the envelope to the HttpReplace call shares one Catch. Any
            ' exception there shows a no-response message and moves on to the next ledger without
            ' adding rows for it.
            Try
                ' The envelope asks Tally to export the Ledger Vouchers report for LEDGERNAME in
                ' XML. Its TDL block modifies that report, setting ExplodeVNum to Yes, ExplodeFlag
                ' and ExplodeNarrFlag to No, and SVFROMDATE and SVTODATE from the pickers. Dates
                ' are written as Day/Month/Year with no zero padding, so day 7 of month 3 gives
                ' "7/3/" followed by the four-digit year.
                GlobalVariable1.RequestXML = "<ENVELOPE>" & _
                                                         "<HEADER>" & _
                               "<VERSION>1</VERSION>" & _
                               "<TALLYREQUEST>Export</TALLYREQUEST>" & _
                               "<TYPE>Data</TYPE>" & _
                               "<ID>Ledger Vouchers</ID>" & _
                               "</HEADER>" & _
                                                                "<BODY>" & _
                                                    "<DESC>" & _
                                                         "<STATICVARIABLES>" & _
                                            "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & _
                                                                "<LEDGERNAME>" & Ledger & "</LEDGERNAME>" & _
                                                            "</STATICVARIABLES>" & _
                                                    "<TDL>" & _
                                                        "<TDLMESSAGE>" & _
                                                            "<REPORT NAME=" & Chr(34) & "Ledger Vouchers" & Chr(34) & " ISMODIFY=" & Chr(34) & "Yes" & Chr(34) & ">" & _
                                                                                              "<ADD> SET:ExplodeVNum :" & Chr(34) & "Yes" & Chr(34) & "</ADD>" & _
                                                                                              "<ADD> SET: ExplodeFlag :" & Chr(34) & "No" & Chr(34) & "</ADD>" & _
                                                                                              "<ADD> SET: SVFROMDATE :" & Chr(34) & Dtp_StartDate_Ext.Value.Day & "/" & Dtp_StartDate_Ext.Value.Month & "/" & Dtp_StartDate_Ext.Value.Year & Chr(34) & "</ADD>" & _
                                                                                                  "<ADD> SET: SVTODATE :" & Chr(34) & Dtp_EndDate_Ext.Value.Day & "/" & Dtp_EndDate_Ext.Value.Month & "/" & Dtp_EndDate_Ext.Value.Year & Chr(34) & "</ADD>" & _
                                                                                                  "<ADD> SET:ExplodeNarrFlag :" & Chr(34) & "No" & Chr(34) & "</ADD>" & _
                                                            "</REPORT>" & _
                                                    "</TDLMESSAGE>" & _
                                                  "</TDL>" & _
                                                "</DESC>" & _
                                            "</BODY>" & _
                    "</ENVELOPE>"

                Response = Nothing
                ' Response_TallyRequest takes no argument, so the envelope reaches it only through
                ' GlobalVariable1.RequestXML, which must be assigned before this call.
                Response = GlobalVariable1.Response_TallyRequest()

                ' Characters that came back as ? or as the replacement character are restored
                ' using only the first branch whose reference appears in the escaped name, tested
                ' in this order. Every ? in the whole reply becomes that one letter. For a name
                ' holding both â and ê, &#226; is tested before &#234;, so all of them become â.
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
                    ' When the name has none of these references, every ? in the reply is deleted
                    ' instead of being replaced.
                    Response = Response.Replace("?", "")
                End If

                ' A reply containing an empty ENVELOPE element adds no rows: Validation is set to
                ' Yes and the ledger is skipped before any sheet or parse work. Validation keeps
                ' the value from the last ledger that reached this check.
                If Response.Contains("<ENVELOPE></ENVELOPE>") Then
                    Validation = "Yes"
                    Continue For
                Else
                    Validation = "No"
                End If

                Try
                    ' Reached only for a reply that had content, since the empty-envelope case has
                    ' already left through Continue For.
                    Call GlobalVariable1.HttpReplace()
                Catch ex As Exception
                End Try

            Catch ex As Exception
                ' Besides request failures, this Catch also receives a reply of Nothing, because
                ' the Replace in the Else branch and the Contains check above have no Try of their
                ' own. The ledger then adds no rows.
                Call GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("No response received from Tally", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Call GlobalVariable1.EndProgressBar()
                Continue For
            End Try

            Try
                Call GlobalVariable1.HttpReplace()
            Catch ex As Exception
            End Try

            Dim respocpy As String = Nothing
            respocpy = RTxt_XML.Text
            respocpy = Response

            ' The reply goes on the clipboard only when it is non-empty, because Clipboard.SetText
            ' throws on an empty or null string. It is cleared again after the text cleanup below.
            If Not String.IsNullOrEmpty(respocpy) Then Clipboard.SetText(respocpy)

            ' Worksheets.Add, with the active sheet as the After argument, inserts a new sheet to
            ' its right and makes it active. That active sheet is deleted again further down,
            ' after the reply text is cleaned.
            Dim theSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

            Try
                Try
                    ' Carriage returns and line feeds become spaces, so the reply is a single
                    ' line. The search string below contains runs of spaces between elements and
                    ' can only match in this flattened form.
                    respocpy = respocpy.Replace(vbCr, " ")
                Catch ex As Exception
                End Try

                Try
                    respocpy = respocpy.Replace(vbLf, " ")
                Catch ex As Exception
                End Try

                ' Empty date elements are removed here because the number of DSPVCHDATE nodes
                ' decides how many grid rows each ledger gets.
                If respocpy.Contains("<DSPVCHDATE></DSPVCHDATE>") = True Then
                    respocpy = respocpy.Replace("<DSPVCHDATE></DSPVCHDATE>", "")
                End If
                If respocpy.Contains("</DSPVCHCRAMT>") = True Then
                    ' An empty VCHLEDNARREXPLOSION element is appended after every closing
                    ' DSPVCHCRAMT tag. For example, "<DSPVCHCRAMT>100</DSPVCHCRAMT>" is followed
                    ' by an empty VCHLEDNARREXPLOSION pair.
                    respocpy = respocpy.Replace("</DSPVCHCRAMT>", "</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>")
                End If
                ' Where the reply already had a VCHLEDNARREXPLOSION element after the credit
                ' amount, separated by exactly six spaces, the pair inserted above is taken out
                ' again, so that entry keeps a single such element. Any other run of whitespace
                ' leaves both in place.
                If respocpy.Contains("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>") = True Then
                    respocpy = respocpy.Replace("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>", "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>")
                End If
            Catch ex As Exception
            End Try

            ' From here on, the cleaned text in respocpy is the reply that every later step works
            ' on.
            Response = respocpy

            Try
                ' All double quotes are removed from the reply and it is trimmed. This happens
                ' before parsing, so quoted text in the reply reaches the grid without its quote
                ' marks.
                Response = Response.Replace("""", "").Trim
            Catch ex As Exception
            End Try

            Try
                ' The reply placed on the clipboard earlier is discarded once the text cleanup is
                ' finished.
                Clipboard.Clear()
            Catch ex As Exception
            End Try

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' Deletes the sheet that the Add above made active. DisplayAlerts is set off again
                ' so that Excel does not ask for confirmation.
                Globals.ThisAddIn.Application.ActiveSheet.Delete()
            Catch ex As Exception
            End Try

            ' The progress bar is ended for this ledger before the processThread message is shown.
            ' STartProgressBar is called only once, before the loop.
            Call GlobalVariable1.EndProgressBar()
            ' Ledger still holds the escaped name at this point, so the message shows references
            ' such as &amp; rather than the original characters.
            PRISAREX_PF.processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")
            ' In Visual Basic, a string compared with = Nothing is also True when it is empty, so
            ' both a missing reply and an empty reply skip the regex cleanup.
            If Response = Nothing Then
                Call GlobalVariable1.EndProgressBar()
            Else
                Try
                    Dim input As String = Response
                    ' Encoded CR/LF and &quot; entities are removed before parsing, so these
                    ' characters do not appear in any cell value.
                    Dim pattern As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    Dim result As String = pattern.Replace(input, "")
                    Response = result
                Catch ex As Exception
                End Try
            End If
            Try
                ' Character code 5 is not allowed in XML 1.0 text, so it is replaced with a space
                ' before XmlDocument tries to load the reply.
                Response = Response.Replace(Chr(5), " ")
            Catch ex As Exception
            End Try

            Try
                Dim results As XmlDocument = New XmlDocument()
                Try
                    ' If the reply text does not parse, GetNewXMLFile is given the same text and
                    ' the document is loaded from test_Db.XML under pfFolderPath instead. If that
                    ' load also fails, the outer Catch ends the progress bar and this ledger adds
                    ' no rows.
                    results.Load(New StringReader(Response))
                Catch ex As Exception
                    Call GetNewXMLFile(Response)
                    results.Load(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\" & "test_Db.XML")
                End Try

                Try
                    Response = Response.Replace("&amp:", "&")
                Catch ex As Exception
                End Try

                ' The absolute path /ENVELOPE selects the document root itself. The loop below
                ' therefore runs at most once per ledger, and the lists declared here hold only
                ' this ledger's values.
                Dim xmlNodeList As XmlNodeList = results.DocumentElement.SelectNodes("/ENVELOPE")

                Dim DSPVCHDATE As String = Nothing
                ' Each field is gathered into its own list in document order. A row is later built
                ' by taking the same index from every list, so the values line up only if each
                ' entry contributes one element of each kind.
                Dim DSPVCHDATEArr As New ArrayList()
                Dim DSPVCHLEDACCOUNT As String = Nothing
                Dim DSPVCHLEDACCOUNTArr As New ArrayList()
                Dim DSPVCHTYPE As String = Nothing
                Dim DSPVCHTYPEArr As New ArrayList()
                Dim EXPLVCHNUMBER As String = Nothing
                Dim EXPLVCHNUMBERArr As New ArrayList()
                Dim DSPVCHDRAMT As String = Nothing
                Dim DSPVCHDRAMTArr As New ArrayList()
                Dim DSPVCHCRAMT As String = Nothing
                Dim DSPVCHCRAMTArr As New ArrayList()

                For Each xmlNode As XmlNode In xmlNodeList
                    Dim rowcon As Integer = 0
                    Dim nodesDSPVCHDATE As XmlNodeList = xmlNode.SelectNodes("DSPVCHDATE")
                    For Each xmlNodeDSPVCHDATE As XmlNode In nodesDSPVCHDATE
                        Try
                            DSPVCHDATE = xmlNodeDSPVCHDATE.InnerText
                            ' The date text is wrapped as CDate('...'), so the grid cell and the
                            ' pasted sheet cell hold that literal text. The wrapper is stripped
                            ' from column A with Excel's Replace once the data is on the sheet.
                            DSPVCHDATE = "CDate('" & DSPVCHDATE & "')"
                            DSPVCHDATEArr.Add(DSPVCHDATE)
                        Catch ex As Exception
                        End Try
                    Next
                    Dim nodesDSPVCHLEDACCOUNT As XmlNodeList = xmlNode.SelectNodes("DSPVCHLEDACCOUNT")
                    For Each xmlNodeDSPVCHLEDACCOUNT As XmlNode In nodesDSPVCHLEDACCOUNT
                        Try
                            DSPVCHLEDACCOUNT = xmlNodeDSPVCHLEDACCOUNT.InnerText
                            DSPVCHLEDACCOUNTArr.Add(DSPVCHLEDACCOUNT)
                        Catch ex As Exception
                        End Try
                    Next
                    Dim nodesDSPVCHTYPE As XmlNodeList = xmlNode.SelectNodes("DSPVCHTYPE")
                    For Each xmlNodeDSPVCHTYPE As XmlNode In nodesDSPVCHTYPE
                        Try
                            ' An empty voucher type is stored as "-". Column D is therefore blank
                            ' only for rows that got no type at their index, and those rows are
                            ' later deleted by the blank-cell check on column D.
                            If xmlNodeDSPVCHTYPE.InnerText <> "" Then
                                DSPVCHTYPE = xmlNodeDSPVCHTYPE.InnerText
                            Else
                                DSPVCHTYPE = "-"
                            End If
                            DSPVCHTYPEArr.Add(DSPVCHTYPE)
                        Catch ex As Exception
                        End Try
                    Next
                    Dim nodesEXPLVCHNUMBER As XmlNodeList = xmlNode.SelectNodes("DSPEXPLVCHNUMBER")
                    For Each xmlNodeEXPLVCHNUMBER As XmlNode In nodesEXPLVCHNUMBER
                        Try
                            If xmlNodeEXPLVCHNUMBER.InnerText <> "" Then
                                EXPLVCHNUMBER = xmlNodeEXPLVCHNUMBER.InnerText
                                ' The first six characters are cut off, then the rest is trimmed
                                ' and its last character dropped. For example, a ten-character
                                ' value ABCDEF123) becomes 123) and then 123. If the value is
                                ' shorter than seven characters, or the remainder is only spaces,
                                ' a Remove call throws and the Catch adds nothing for that node.
                                EXPLVCHNUMBER = EXPLVCHNUMBER.Remove(0, 6)
                                EXPLVCHNUMBER = EXPLVCHNUMBER.Trim.Remove(EXPLVCHNUMBER.Trim.Length - 1)
                            Else
                                EXPLVCHNUMBER = "-"
                            End If
                            EXPLVCHNUMBERArr.Add(EXPLVCHNUMBER)
                        Catch ex As Exception
                        End Try
                    Next
                    Dim nodesDSPVCHDRAMT As XmlNodeList = xmlNode.SelectNodes("DSPVCHDRAMT")
                    For Each xmlNodeDSPVCHDRAMT As XmlNode In nodesDSPVCHDRAMT
                        Try
                            DSPVCHDRAMT = xmlNodeDSPVCHDRAMT.InnerText
                            ' Minus signs are stripped, so DSPVCHDRAMT values are stored unsigned.
                            ' For example, -2500.00 becomes 2500.00.
                            DSPVCHDRAMT = DSPVCHDRAMT.Replace("-", "")
                            DSPVCHDRAMTArr.Add(DSPVCHDRAMT)
                        Catch ex As Exception
                        End Try
                    Next
                    ' Values from DSPVCHCRAMT are kept exactly as received, unlike the debit
                    ' values above, which lose their minus signs.
                    Dim nodesDSPVCHCRAMT As XmlNodeList = xmlNode.SelectNodes("DSPVCHCRAMT")
                    For Each xmlNodeDSPVCHCRAMT As XmlNode In nodesDSPVCHCRAMT
                        Try
                            DSPVCHCRAMT = xmlNodeDSPVCHCRAMT.InnerText
                            DSPVCHCRAMTArr.Add(DSPVCHCRAMT)
                        Catch ex As Exception
                        End Try
                    Next

                    ' One grid row is added per date node of this ledger, and each cell takes the
                    ' element at index ii of its list. If a list is shorter than the date count,
                    ' Item throws, the Catch leaves that cell empty, and the row is still kept.
                    For ii As Integer = 0 To nodesDSPVCHDATE.Count - 1
                        DGV_LedVch_Summary.Rows.Add()
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(0).Value = DSPVCHDATEArr.Item(ii)
                        Catch ex As Exception
                        End Try
                        Try
                            ' Character references such as "&amp;" and "&#194;" are turned back for display.
                            Ledger = System.Net.WebUtility.HtmlDecode(Ledger)
                            ' Column B gets the decoded ledger name for every row of this ledger,
                            ' which keeps rows from different ledgers distinguishable after they
                            ' are merged.
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(1).Value = Ledger
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(2).Value = DSPVCHLEDACCOUNTArr.Item(ii)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(3).Value = DSPVCHTYPEArr.Item(ii)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(4).Value = EXPLVCHNUMBERArr.Item(ii)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(5).Value = DSPVCHDRAMTArr.Item(ii)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(6).Value = DSPVCHCRAMTArr.Item(ii)
                        Catch ex As Exception
                        End Try
                    Next
                Next
            Catch ex As Exception
                ' A parse failure for this ledger ends the progress bar, and the loop continues
                ' with the next ledger. Rows already added stay in the grid.
                Call GlobalVariable1.EndProgressBar()
            End Try
        Next
        ' GFName is set after the loop whether or not any rows were found.
        GlobalVariable1.GFName = "FixedAssetsSoldDuringYear"

        ' With no rows at all, a new sheet is named through ListOfSheetNames and filled with the
        ' single message No Records Found, and Exit Sub skips all later formatting. If anything in
        ' this block throws before Exit Sub, execution falls through to the shared steps below
        ' with an empty grid.
        If DGV_LedVch_Summary.RowCount = 0 Then
            Try
                Dim theSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                'Rename the sheet name as per the button name
                Dim SheetName1 As String = "FixedAssetsSoldDuringYear"
                Try
                    ' ListOfSheetNames maps the fixed key to a sheet name. If the lookup or the
                    ' rename throws, the new sheet keeps the default name Excel gave it.
                    SheetFileName = GlobalVariable1.ListOfSheetNames(SheetName1)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
                Catch ex As Exception
                End Try

                ' The whole sheet is selected and cleared, and Font.Bold is then applied to that
                ' same selection, which is what makes the A1 message bold.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                Globals.ThisAddIn.Application.Selection.ClearContents()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).value = "No Records Found"
                Globals.ThisAddIn.Application.Selection.Font.Bold = True
                Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Exit Sub
            Catch ex As Exception
            End Try
        Else
            ' Validation is reset because an empty reply for an earlier ledger may have left it at
            ' Yes. With No, the full formatting and sort path below is taken instead of the jump
            ' to EndLine.
            Validation = "No"

            Dim Sheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            'Rename the sheet name as per the button name
            Dim SheetName1 As String = "FixedAssetsSoldDuringYear"
            Try
                ' Same lookup and rename as in the empty case. On failure, the sheet keeps the
                ' default name Excel gave it.
                SheetFileName = GlobalVariable1.ListOfSheetNames(SheetName1)
                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
            Catch ex As Exception
            End Try
            Try
                Call GlobalVariable1.Delimiters()
            Catch ex As Exception
            End Try
            ' Row 1 takes each grid column's HeaderText. Sheet columns follow grid order: the
            ' date, ledger name, DSPVCHLEDACCOUNT, type, voucher number, DSPVCHDRAMT and
            ' DSPVCHCRAMT values land in A to G.
            Dim i As Integer = 0
            For i = 0 To DGV_LedVch_Summary.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = DGV_LedVch_Summary.Columns(i).HeaderText.ToString
            Next
            Dim theSheet1 As Object = Globals.ThisAddIn.Application.ActiveSheet
            theSheet1.Range("A1").EntireRow.Font.Bold = True

            ' Copy mode without header text keeps the grid headers out of the copied block, since
            ' row 1 already holds them.
            DGV_LedVch_Summary.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            DGV_LedVch_Summary.SelectAll()
            Dim textstring As String
            textstring = TryCast(DGV_LedVch_Summary.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
            Clipboard.SetText(textstring, TextDataFormat.UnicodeText)
            ' The paste area starts at A2 and ends at row RowCount + 1 because row 1 holds
            ' headers. For example, 40 grid rows fill rows 2 to 41, across as many columns as
            ' ConvertToLetter(ColumnCount) names.
            theSheet1.Range("A2:" & GlobalVariable1.ConvertToLetter(DGV_LedVch_Summary.ColumnCount) & CInt(DGV_LedVch_Summary.RowCount + 1)).Select()
            theSheet1.Paste()
            Clipboard.Clear()
            releaseObject1(theSheet1)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
            ' Selecting row 2 before setting FreezePanes freezes everything above it, so the
            ' header row stays visible while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            ' Each used column wider than 80 after AutoFit is capped at 80 and has text wrapping
            ' turned on, so long names wrap instead of widening the sheet.
            For m As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, m + 1).entirecolumn.select()
                If (Globals.ThisAddIn.Application.Selection.ColumnWidth) > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, m + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, m + 1).select()
            Next m

        End If

        GlobalVariable1.FreezeHeaderRow()

        ' An empty grid reaches this point only when the no-records block threw before its Exit
        ' Sub, and Validation is Yes only if the reset above was skipped. In either case, the date
        ' wrapper is stripped and the code jumps to EndLine, skipping the sorting and styling.
        If DGV_LedVch_Summary.RowCount = 0 Or Validation = "Yes" Then
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=XlLookAt.xlPart, _
                                    SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                                    ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=XlLookAt.xlPart, _
                                    SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                                    ReplaceFormat:=False)
            Catch ex As Exception
            End Try
            GoTo EndLine
        End If

        ' Removing the CDate(' prefix and the ') suffix leaves only the date text in column A, as
        ' Excel writes each replaced value back into its cell.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
        Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=XlLookAt.xlPart, _
                                    SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                                    ReplaceFormat:=False)
        Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=XlLookAt.xlPart, _
                                    SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                                    ReplaceFormat:=False)

        Try
            Call GlobalVariable1.HormoniseColName()
        Catch ex As Exception
        End Try
        Try
            Globals.ThisAddIn.Application.Range("A1").Select()
            ' Selection.AutoFilter toggles a filter on the region around A1. It is toggled again
            ' at EndLine before a field filter is applied to A1:G.
            Globals.ThisAddIn.Application.Selection.AutoFilter()
        Catch ex As Exception
        End Try
        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
        ' Columns are aligned as follows: A right, B and C left, D to F right, and G left.
        ' Selecting a cell and taking its EntireColumn applies the alignment to the whole column,
        ' including the header.
        Try
            '##########set the style in report amount details
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
            Globals.ThisAddIn.Application.Selection.entirecolumn.select()
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
            Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C2").Select()
            Globals.ThisAddIn.Application.Selection.entirecolumn.select()
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Range("D2:F2").Select()
            Globals.ThisAddIn.Application.Selection.entirecolumn.select()
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
            Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select()
            Globals.ThisAddIn.Application.Selection.entirecolumn.select()
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
        Catch ex As Exception
        End Try

        Try
            Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").EntireColumn.Select()
            ' Columns F and G hold the two amount lists from the grid's last two cells, so they
            ' get the Comma number style.
            Globals.ThisAddIn.Application.Selection.Style = "Comma"
        Catch ex As Exception
        End Try
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.Selection.EntireRow.Select()
            ' Row 1 is left-aligned after the column alignments above, which overrides them, and
            ' the earlier centring, for the headers.
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
        Catch ex As Exception
        End Try

        Try
            ' Rows whose column D is blank are deleted. SpecialCells throws when column D has no
            ' blank cell in the used area, and the empty Catch then leaves the sheet as it is.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("D").SpecialCells(XlCellType.xlCellTypeBlanks).EntireRow.Delete()
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
        Catch ex As Exception
        End Try

        Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' The sheet named by LedgerName1 is sorted ascending on A, then D, then E, with row 1
            ' treated as the header. The sort fields are cleared first so that keys from an
            ' earlier sort do not add to these three.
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
            ' The fallback XML file written during parsing is removed here. The jump to EndLine
            ' skips this step, so the file can remain until a later run reaches this point.
            If File.Exists(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\" & "test_Db.XML") Then
                File.Delete(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\" & "test_Db.XML")
            End If
        Catch ex As Exception
        End Try

EndLine:
        ' Last1 is the row count of the used range. It bounds both the row selection and the
        ' filter range below.
        Dim Last1 As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.Selection.AutoFilter()
            Globals.ThisAddIn.Application.ActiveSheet.Rows("2" & ":" & Last1 & "").Select()
            ' Column G, the seventh field, is filtered to blank cells, and the rows 2 to Last1
            ' selected just before are deleted. With the filter on, Excel deletes only the visible
            ' rows, so every row with an empty G value goes. ShowAllData then brings the remaining
            ' rows back into view.
            Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$G$" & Last1 & "").AutoFilter(Field:=7, Criteria1:="=")
            Globals.ThisAddIn.Application.Selection.Delete(Shift:=XlDirection.xlUp)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.ActiveSheet.ShowAllData()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' Deleting column F shifts G into F, so the sheet keeps only the values from the
            ' grid's last cell, now headed Amount. For example, a row with 500 in F and nothing in
            ' G was removed by the filter, while a row with 750 in G ends with 750 under Amount.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("F:F").Delete()
            Globals.ThisAddIn.Application.ActiveSheet.Range("F1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Amount"
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        Catch ex As Exception
        End Try
    End Sub

End Class
