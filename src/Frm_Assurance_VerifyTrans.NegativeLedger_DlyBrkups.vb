' Fetches the vouchers of the selected ledger for the period set in the two date pickers and
' writes them to a new Excel worksheet. NegativeLedger_DlyBrkups builds an XML export envelope and
' gets the reply from Response_TallyRequest. It then patches characters the reply could not carry,
' normalises the markup, parses it with XmlDocument into parallel lists and fills
' DGV_LedVch_Summary row by row. The grid is copied through the clipboard into a fresh sheet,
' which is formatted, pruned of columns, sorted and renamed after the ledger. EscapeLedgerName
' prepares the name placed in the request. The grid, the clipboard and the active sheet are shared
' state, so each step relies on the one before leaving the expected sheet active.
Imports System.IO
Imports System.Net.Dns
Imports System.Net.NetworkInformation
Imports System.Security
Imports System.Xml
Imports System.Management
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Text.RegularExpressions
Imports System.Security.Cryptography
Imports Newtonsoft.Json
Imports System.Text
Imports System.Math
Imports System.Runtime.InteropServices
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ProgressBar
Imports WINCER_PF
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.VisualBasic
Partial Public Class Frm_Assurance_VerifyTrans
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the whole export in one pass: request, reply repair, parsing into the grid, pasting
    ''' into a sheet, then formatting. The labels Response, Ending and CheckColumnName let the
    ''' empty-reply case skip parsing and layout. When the grid ends with no rows, the form is
    ''' closed and the sub exits early. An exception inside the outer Try ends that block and falls
    ''' through to the trailing steps, which check RowCount again before touching the sheet.
    ''' </summary>
    Private Sub NegativeLedger_DlyBrkups()
        ' Screen redraws and Excel prompts are switched off for the many sheet changes below. With
        ' alerts off, sheet deletions go ahead without a confirmation dialog.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        Dim NewXML As String = Nothing
        ' Shared request state is cleared before a new envelope is built.
        GlobalVariable1.RequestXML = Nothing

        Try
            ' The progress window stays up until GlobalVariable1.EndProgressBar is called, which
            ' happens before each Exit Sub and at the end of the sub.
            processThread.Show("Extracting the Results...Please wait...")
            ' Ledger starts as the plain selected name. The chain below may rewrite it, and the
            ' grid fill later resets it to Selected_StockItem for display.
            Ledger = Selected_StockItem

            ' This is an ElseIf chain, so only the first character kind found, in this order, is
            ' rewritten. A name holding both "&" and "Â" gets only the "&" escaped. Ledger is used
            ' to pick the letter that repairs the reply below; the request at LEDGERNAME escapes
            ' the name itself, with every non-ASCII letter as a numeric character reference.
            If Ledger.Contains("&") Then
                Try
                    Ledger = Ledger.Replace("&", "&amp;")
                Catch ex As Exception

                End Try
            ElseIf Ledger.Contains("'") Then
                Try
                    Ledger = Ledger.Replace("'", "")
                Catch ex As Exception

                End Try
            ElseIf Ledger.Contains("""") Then
                Try
                    Ledger = Ledger.Replace("""", "")
                Catch ex As Exception

                End Try
            ElseIf Ledger.Contains("Â") Then
                Try
                    Ledger = Ledger.Replace("Â", "&#194;")
                Catch ex As Exception

                End Try
            ElseIf Ledger.Contains("Ĉ") Then
                Try
                    Ledger = Ledger.Replace("Ĉ", "&#264;")
                Catch ex As Exception

                End Try
            ElseIf Ledger.Contains("Ê") Then
                Try
                    Ledger = Ledger.Replace("Ê", "&#202;")
                Catch ex As Exception

                End Try
            ElseIf Ledger.Contains("Ĝ") Then
                Try
                    Ledger = Ledger.Replace("Ĝ", "&#284;")
                Catch ex As Exception

                End Try
            ElseIf Ledger.Contains("Ĥ") Then
                Try
                    Ledger = Ledger.Replace("Ĥ", "&#292;")
                Catch ex As Exception

                End Try
            ElseIf Ledger.Contains("Î") Then
                Try
                    Ledger = Ledger.Replace("Î", "&#206;")
                Catch ex As Exception

                End Try
            ElseIf Ledger.Contains("Ĵ") Then
                Try
                    Ledger = Ledger.Replace("Ĵ", "&#308;")
                Catch ex As Exception

                End Try
            ElseIf Ledger.Contains("Ô") Then
                Try
                    Ledger = Ledger.Replace("Ô", "&#212;")
                Catch ex As Exception

                End Try
            ElseIf Ledger.Contains("Ŝ") Then
                Try
                    Ledger = Ledger.Replace("Ŝ", "&#348;")
                Catch ex As Exception

                End Try
            ElseIf Ledger.Contains("Û") Then
                Try
                    Ledger = Ledger.Replace("Û", "&#219;")
                Catch ex As Exception

                End Try
            ElseIf Ledger.Contains("Ŵ") Then
                Try
                    Ledger = Ledger.Replace("Ŵ", "&#372;")
                Catch ex As Exception

                End Try
            ElseIf Ledger.Contains("Ŷ") Then
                Try
                    Ledger = Ledger.Replace("Ŷ", "&#374;")
                Catch ex As Exception

                End Try
            ElseIf Ledger.Contains("Ẑ") Then
                Try
                    Ledger = Ledger.Replace("Ẑ", "&#7824;")
                Catch ex As Exception

                End Try
            ElseIf Ledger.Contains("â") Then
                Try
                    Ledger = Ledger.Replace("â", "&#226;")
                Catch ex As Exception

                End Try
            ElseIf Ledger.Contains("ĉ") Then
                Try
                    Ledger = Ledger.Replace("ĉ", "&#265;")
                Catch ex As Exception

                End Try
            ElseIf Ledger.Contains("ê") Then
                Try
                    Ledger = Ledger.Replace("ê", "&#234;")
                Catch ex As Exception

                End Try
            ElseIf Ledger.Contains("ĝ") Then
                Try
                    Ledger = Ledger.Replace("ĝ", "&#285;")
                Catch ex As Exception

                End Try
            ElseIf Ledger.Contains("ĥ") Then
                Try
                    Ledger = Ledger.Replace("ĥ", "&#293;")
                Catch ex As Exception

                End Try
            ElseIf Ledger.Contains("î") Then
                Try
                    Ledger = Ledger.Replace("î", "&#238;")
                Catch ex As Exception

                End Try
            ElseIf Ledger.Contains("ĵ") Then
                Try
                    Ledger = Ledger.Replace("ĵ", "&#309;")
                Catch ex As Exception

                End Try
            ElseIf Ledger.Contains("ô") Then
                Try
                    Ledger = Ledger.Replace("ô", "&#244;")
                Catch ex As Exception

                End Try
            ElseIf Ledger.Contains("ŝ") Then
                Try
                    Ledger = Ledger.Replace("ŝ", "&#349;")
                Catch ex As Exception
                End Try
            ElseIf Ledger.Contains("û") Then
                Try
                    Ledger = Ledger.Replace("û", "&#251;")
                Catch ex As Exception
                End Try
            ElseIf Ledger.Contains("ŵ") Then
                Try
                    Ledger = Ledger.Replace("ŵ", "&#373;")
                Catch ex As Exception
                End Try
            ElseIf Ledger.Contains("ŷ") Then
                Try
                    Ledger = Ledger.Replace("ŷ", "&#375;")
                Catch ex As Exception
                End Try
            ElseIf Ledger.Contains("ẑ") Then
                Try
                    Ledger = Ledger.Replace("ẑ", "&#7825;")
                Catch ex As Exception

                End Try
            Else
                Ledger = Ledger
            End If

            Try
                ' The envelope asks for the Ledger Vouchers report in XML form, for one ledger and
                ' one date range. Pieces are appended in document order, so each closing tag must
                ' follow its opener exactly as written.
                RequestXML = "<ENVELOPE>"
                RequestXML = RequestXML + "<HEADER>"
                RequestXML = RequestXML + "<VERSION>1</VERSION>"
                RequestXML = RequestXML + "<TALLYREQUEST>Export</TALLYREQUEST>"
                RequestXML = RequestXML + "<TYPE>Data</TYPE>"
                RequestXML = RequestXML + "<ID>Ledger Vouchers</ID>"
                RequestXML = RequestXML + "</HEADER>"
                RequestXML = RequestXML + "<BODY>"
                RequestXML = RequestXML + "<DESC>"
                RequestXML = RequestXML + "<STATICVARIABLES>"

                RequestXML = RequestXML + "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>"
                ' The name comes from Selected_StockItem through EscapeLedgerName, not from
                ' Ledger. Markup characters therefore become entities, and letters above 127
                ' become numeric references. For example, "Café & Co" is sent as "Caf&#233; &amp;
                ' Co".
                RequestXML = RequestXML + "<LEDGERNAME>" & EscapeLedgerName(Selected_StockItem) & "</LEDGERNAME>"


                RequestXML = RequestXML + "</STATICVARIABLES>"
                RequestXML = RequestXML + "<TDL>"
                RequestXML = RequestXML + "<TDLMESSAGE>"
                ' The TDL block modifies the named report in place (ISMODIFY) and sets its report
                ' variables, including the period bounds taken from the two date pickers.
                RequestXML = RequestXML + "<REPORT NAME=""Ledger Vouchers"" ISMODIFY=""Yes"">"
                RequestXML = RequestXML + "<ADD> SET:ExplodeVNum :""Yes""</ADD>"
                RequestXML = RequestXML + "<ADD> SET: ExplodeFlag :""No""</ADD>"
                ' Dates are sent as day/month/year built from the picker's integer parts, so they
                ' are not zero-padded: day 5 gives "5", not "05". The end date below uses the same
                ' pattern.
                RequestXML = RequestXML + "<ADD> SET: SVFROMDATE :""" & Dtp_StartDate_Inv.Value.Day & "/" & Dtp_StartDate_Inv.Value.Month & "/" & Dtp_StartDate_Inv.Value.Year & """</ADD>"
                RequestXML = RequestXML + "<ADD> SET: SVTODATE :""" & Dtp_EndDate_Inv.Value.Day & "/" & Dtp_EndDate_Inv.Value.Month & "/" & Dtp_EndDate_Inv.Value.Year & """</ADD>"
                RequestXML = RequestXML + "<ADD> SET:ExplodeNarrFlag :NO</ADD>"
                RequestXML = RequestXML + "</REPORT>"
                RequestXML = RequestXML + "</TDLMESSAGE>"
                RequestXML = RequestXML + "</TDL>"
                RequestXML = RequestXML + "</DESC>"
                RequestXML = RequestXML + "</BODY>"
                RequestXML = RequestXML + "</ENVELOPE>"

                Try
                    ' Clearing first means an empty or failed reply leaves RowCount at 0. Later
                    ' steps use that count to decide whether to build a sheet at all.
                    DGV_LedVch_Summary.Rows.Clear()
                Catch ex As Exception

                End Try

                NewXML = Nothing
                NewXML = Response_TallyRequest()

                If Ledger.Contains("&#194;") Then
                    Try
                        NewXML = NewXML.Replace("?", "Â")
                    Catch ex As Exception
                    End Try
                    Try
                        NewXML = NewXML.Replace("�", "Â")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#264;") Then
                    Try
                        NewXML = NewXML.Replace("?", "Ĉ")
                    Catch ex As Exception
                    End Try
                    Try
                        NewXML = NewXML.Replace("�", "Ĉ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#202;") Then
                    Try
                        NewXML = NewXML.Replace("?", "Ê")
                    Catch ex As Exception
                    End Try
                    Try
                        NewXML = NewXML.Replace("�", "Ê")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#284;") Then
                    Try
                        NewXML = NewXML.Replace("?", "Ĝ")
                    Catch ex As Exception
                    End Try
                    Try
                        NewXML = NewXML.Replace("�", "Ĝ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#292;") Then
                    Try
                        NewXML = NewXML.Replace("?", "Ĥ")
                    Catch ex As Exception
                    End Try
                    Try
                        NewXML = NewXML.Replace("�", "Ĥ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#206;") Then
                    Try
                        NewXML = NewXML.Replace("?", "Î")
                    Catch ex As Exception
                    End Try
                    Try
                        NewXML = NewXML.Replace("�", "Î")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#308;") Then
                    Try
                        NewXML = NewXML.Replace("?", "Ĵ")
                    Catch ex As Exception
                    End Try
                    Try
                        NewXML = NewXML.Replace("�", "Ĵ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#212;") Then
                    Try
                        NewXML = NewXML.Replace("?", "Ô")
                    Catch ex As Exception
                    End Try
                    Try
                        NewXML = NewXML.Replace("�", "Ô")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#348;") Then
                    Try
                        NewXML = NewXML.Replace("?", "Ŝ")
                    Catch ex As Exception
                    End Try
                    Try
                        NewXML = NewXML.Replace("�", "Ŝ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#219;") Then
                    Try
                        NewXML = NewXML.Replace("?", "Û")
                    Catch ex As Exception
                    End Try
                    Try
                        NewXML = NewXML.Replace("�", "Û")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#372;") Then
                    Try
                        NewXML = NewXML.Replace("?", "Ŵ")
                    Catch ex As Exception
                    End Try
                    Try
                        NewXML = NewXML.Replace("�", "Ŵ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#374;") Then
                    Try
                        NewXML = NewXML.Replace("?", "Ŷ")
                    Catch ex As Exception
                    End Try
                    Try
                        NewXML = NewXML.Replace("�", "Ŷ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#7824;") Then
                    Try
                        NewXML = NewXML.Replace("?", "Ẑ")
                    Catch ex As Exception
                    End Try
                    Try
                        NewXML = NewXML.Replace("�", "Ẑ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#226;") Then
                    Try
                        NewXML = NewXML.Replace("?", "â")
                    Catch ex As Exception
                    End Try
                    Try
                        NewXML = NewXML.Replace("�", "â")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#265;") Then
                    Try
                        NewXML = NewXML.Replace("?", "ĉ")
                    Catch ex As Exception
                    End Try
                    Try
                        NewXML = NewXML.Replace("�", "ĉ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#234;") Then
                    Try
                        NewXML = NewXML.Replace("?", "ê")
                    Catch ex As Exception
                    End Try
                    Try
                        NewXML = NewXML.Replace("�", "ê")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#285;") Then
                    Try
                        NewXML = NewXML.Replace("?", "ĝ")
                    Catch ex As Exception
                    End Try
                    Try
                        NewXML = NewXML.Replace("�", "ĝ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#293;") Then
                    Try
                        NewXML = NewXML.Replace("?", "ĥ")
                    Catch ex As Exception
                    End Try
                    Try
                        NewXML = NewXML.Replace("�", "ĥ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#238;") Then
                    Try
                        NewXML = NewXML.Replace("?", "î")
                    Catch ex As Exception
                    End Try
                    Try
                        NewXML = NewXML.Replace("�", "î")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#309;") Then
                    Try
                        NewXML = NewXML.Replace("?", "ĵ")
                    Catch ex As Exception
                    End Try
                    Try
                        NewXML = NewXML.Replace("�", "ĵ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#244;") Then
                    Try
                        NewXML = NewXML.Replace("?", "ô")
                    Catch ex As Exception
                    End Try
                    Try
                        NewXML = NewXML.Replace("�", "ô")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#349;") Then
                    Try
                        NewXML = NewXML.Replace("?", "ŝ")
                    Catch ex As Exception
                    End Try
                    Try
                        NewXML = NewXML.Replace("�", "ŝ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#251;") Then
                    Try
                        NewXML = NewXML.Replace("?", "û")
                    Catch ex As Exception
                    End Try
                    Try
                        NewXML = NewXML.Replace("�", "û")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#373;") Then
                    Try
                        NewXML = NewXML.Replace("?", "ŵ")
                    Catch ex As Exception
                    End Try
                    Try
                        NewXML = NewXML.Replace("�", "ŵ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#375;") Then
                    Try
                        NewXML = NewXML.Replace("?", "ŷ")
                    Catch ex As Exception
                    End Try
                    Try
                        NewXML = NewXML.Replace("�", "ŷ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#7825;") Then
                    Try
                        NewXML = NewXML.Replace("?", "ẑ")
                    Catch ex As Exception
                    End Try
                    Try
                        NewXML = NewXML.Replace("�", "ẑ")
                    Catch ex As Exception
                    End Try
                Else
                    ' With no escaped letter in Ledger, every "?" is dropped from the reply.
                    NewXML = NewXML.Replace("?", "")
                End If

                ' A reply that is only an empty envelope holds no vouchers. Validation is set and
                ' control jumps to Response, where RowCount is 0 because the grid was cleared. The
                ' flow then goes on to Ending and CheckColumnName, which end the progress bar,
                ' close the form and exit. A Nothing reply throws at this call at the latest and
                ' lands in the handler below.
                If NewXML.Contains("<ENVELOPE></ENVELOPE>") Then
                    Validation = "Yes"
                    GoTo Response
                Else
                    Try
                        GlobalVariable1.HttpReplace()
                    Catch ex As Exception

                    End Try
                End If

            Catch ex As Exception
                ' Any exception in building, requesting or repairing lands here. Screen updating
                ' is restored and the message is shown, but execution then continues with the
                ' steps below rather than leaving the sub.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("No response received from Tally", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                GlobalVariable1.EndProgressBar()
            End Try

            Try
                ' Runs on every path that reaches this point, including after the no-response
                ' message; any failure is ignored.
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try

            Dim NewXML3 As String = Nothing
            NewXML3 = RTxt_XML1.Text
            NewXML3 = NewXML

            ' Clipboard.SetText throws on a null or empty string. The outer Catch then ends the
            ' main Try, and execution resumes after it.
            Clipboard.SetText(NewXML3)

            Dim newwsWorksheet As Object
            ' Adding a sheet with only the After argument places it right after the active sheet
            ' and makes it active. This sheet is deleted again once the text clean-up below is
            ' done.
            newwsWorksheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Try
                Try
                    ' CR and LF become spaces rather than being removed. A CR LF pair followed by
                    ' four indent spaces therefore leaves exactly the six spaces matched further
                    ' down.
                    NewXML3 = NewXML3.Replace(vbCr, " ")
                Catch ex As Exception

                End Try

                Try
                    NewXML3 = NewXML3.Replace(vbLf, " ")
                Catch ex As Exception

                End Try

                ' Empty date elements are removed, so they are not counted by the date list that
                ' decides how many grid rows are added.
                If NewXML3.Contains("<DSPVCHDATE></DSPVCHDATE>") Then
                    NewXML3 = NewXML3.Replace("<DSPVCHDATE></DSPVCHDATE>", "")
                End If

                ' An empty narration element is inserted after every DSPVCHCRAMT element, so each
                ' voucher contributes one entry to the narration list. This keeps that list
                ' aligned by index with the others.
                If NewXML3.Contains("</DSPVCHCRAMT>") Then
                    NewXML3 = NewXML3.Replace("</DSPVCHCRAMT>", "</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>")
                End If

                ' Where the reply already had a narration right after DSPVCHCRAMT, separated by
                ' exactly six spaces, the inserted empty element is taken out again so that
                ' voucher keeps one narration. Any other spacing leaves both elements in place.
                If NewXML3.Contains("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>") Then
                    NewXML3 = NewXML3.Replace("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>", "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>")
                End If
            Catch ex As Exception

            End Try

            NewXML = NewXML3

            Try
                ' All double-quote characters are removed and outer whitespace is trimmed before
                ' parsing.
                NewXML = NewXML.Replace("""", "").Trim()
            Catch ex As Exception

            End Try

            Try
                ' Clears the raw reply placed on the clipboard earlier, before the grid content is
                ' copied through the clipboard later.
                Clipboard.Clear()
            Catch ex As Exception

            End Try

            Try
                ' The sheet added above is still active, so this deletes it. Alerts are switched
                ' off again so Excel does not ask for confirmation.
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ActiveSheet.Delete()
            Catch ex As Exception

            End Try

            GlobalVariable1.EndProgressBar()
            ' Ledger still holds the escaped form here, so a name containing "&" shows as "&amp;"
            ' in this message.
            WINCER_PF.processThread.Show("Extracting " + Ledger + " Transactions...Please wait...")

            ' In Visual Basic, comparing a String to Nothing with = is also True for an empty
            ' string, so both cases skip the entity removal.
            If NewXML = Nothing Then
                GlobalVariable1.EndProgressBar()

            Else
                Try
                    Dim str As String = NewXML
                    ' Encoded line breaks and &quot; entities are removed before parsing, so
                    ' narrations lose their line breaks and quote characters.
                    Dim rgx As New System.Text.RegularExpressions.Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    Dim result As String = rgx.Replace(str, "")
                    NewXML = result
                Catch ex As Exception

                End Try
            End If

            Try
                ' Character code 5 is not allowed in XML 1.0 text, so it is turned into a space
                ' before XmlDocument.Load sees it.
                NewXML = NewXML.Replace(ChrW(5), " ")
            Catch ex As Exception

            End Try

            Try
                Dim XmlDoc As XmlDocument = New XmlDocument
                Try
                    ' If the string does not parse, GetNewXMLFile is given the text and the
                    ' document is loaded from test_Db.XML under pfFolderPath instead. That file is
                    ' deleted after the sheet formatting when that path is reached. If this second
                    ' load also throws, the outer Catch skips all parsing and the grid stays
                    ' empty.
                    XmlDoc.Load(New IO.StringReader(NewXML))
                Catch ex As Exception
                    GetNewXMLFile(NewXML)

                    XmlDoc.Load(pfFolderPath + "\WINCER\T_CAAT\test_Db.XML")
                End Try

                Try
                    NewXML = NewXML.Replace("&amp:", "&")
                Catch ex As Exception

                End Try

                ' SelectNodes with the absolute path /ENVELOPE returns the root when it is named
                ' ENVELOPE, so the loop body runs once. With any other root name, nothing is read.
                Dim dsp_Vch_LedNodes As XmlNodeList = XmlDoc.DocumentElement.SelectNodes("/ENVELOPE")
                Dim LedValue As String = Nothing

                Dim DateValue As String = Nothing
                ' Each kind of child element goes into its own list. The lists are later joined
                ' only by position: item i of every list is taken to belong to the i-th voucher.
                Dim DateArraylist As New System.Collections.ArrayList

                Dim LedgerValue As String = Nothing
                Dim LedgerArraylist As New System.Collections.ArrayList

                Dim LedgerTypeValue As String = Nothing
                Dim LedgerTypeArraylist As New System.Collections.ArrayList

                Dim VchNumValue As String = Nothing
                Dim VchNumArraylist As New System.Collections.ArrayList

                Dim DrAmtValue As String = Nothing
                Dim DrAmtArraylist As New System.Collections.ArrayList

                Dim CrAmtValue As String = Nothing
                Dim CrAmtArraylist As New System.Collections.ArrayList

                Dim NarrValue As String = Nothing
                Dim NarrArraylist As New System.Collections.ArrayList

                For Each dsp_Vch_LedNode As XmlNode In dsp_Vch_LedNodes ' Parse the contents into a collection list
                    ' i is reused as the row counter of the grid fill at the end of this
                    ' iteration.
                    Dim i As Integer = 0

                    ' Only direct children of ENVELOPE are read, since each relative path names a
                    ' child element.
                    Dim dspVchDate As XmlNodeList = dsp_Vch_LedNode.SelectNodes("DSPVCHDATE")
                    For Each dateNode As XmlNode In dspVchDate
                        Try
                            DateValue = dateNode.InnerText

                            ' The reply's value X is stored as the text CDate('X'). After the
                            ' paste, the Replace calls on column A strip "CDate('" and "')" again,
                            ' leaving X in the cell.
                            DateValue = "CDate('" + DateValue + "')"

                            DateArraylist.Add(DateValue)

                        Catch ex As Exception

                        End Try
                    Next

                    Dim dspVchNd As XmlNodeList = dsp_Vch_LedNode.SelectNodes("DSPVCHLEDACCOUNT")
                    For Each ledNode As XmlNode In dspVchNd
                        Try
                            LedValue = ledNode.InnerText

                            LedgerArraylist.Add(LedValue)

                        Catch ex As Exception

                        End Try
                    Next

                    Dim dspVchTypeNd As XmlNodeList = dsp_Vch_LedNode.SelectNodes("DSPVCHTYPE")
                    For Each typeNode As XmlNode In dspVchTypeNd
                        Try
                            LedgerTypeValue = typeNode.InnerText
                            ' An empty voucher type is stored as "-" so the list keeps one entry
                            ' per element.
                            If LedgerTypeValue <> "" Then
                                LedgerTypeValue = typeNode.InnerText
                            Else
                                LedgerTypeValue = "-"
                            End If
                            LedgerTypeArraylist.Add(LedgerTypeValue)

                        Catch ex As Exception

                        End Try
                    Next

                    Dim dspExplVchNoNd As XmlNodeList = dsp_Vch_LedNode.SelectNodes("DSPEXPLVCHNUMBER")
                    For Each vchNoNode As XmlNode In dspExplVchNoNd
                        Try
                            If vchNoNode.InnerText <> "" Then
                                VchNumValue = vchNoNode.InnerText

                                ' This drops the first six characters, trims, then drops the last
                                ' character. Text shorter than six characters throws at Remove(0,
                                ' 6). Exactly six characters, or a remainder of only spaces,
                                ' leaves an empty string, so Remove(-1) throws. In both cases "-"
                                ' is added for that voucher.
                                VchNumValue = VchNumValue.Remove(0, 6)
                                VchNumValue = VchNumValue.Trim()
                                VchNumValue = VchNumValue.Remove(VchNumValue.Length - 1)
                            Else
                                VchNumValue = "-"
                            End If
                            VchNumArraylist.Add(VchNumValue)

                        Catch ex As Exception
                            VchNumArraylist.Add("-")

                        End Try
                    Next

                    Dim dspDrAmtNd As XmlNodeList = dsp_Vch_LedNode.SelectNodes("DSPVCHDRAMT")
                    For Each drAmtNode As XmlNode In dspDrAmtNd
                        Try
                            DrAmtValue = drAmtNode.InnerText
                            ' Every minus sign is removed from the DSPVCHDRAMT text, so "-1500.00"
                            ' is stored as "1500.00". The DSPVCHCRAMT text below is kept as given.
                            DrAmtValue = DrAmtValue.Replace("-", "")
                            DrAmtArraylist.Add(DrAmtValue)

                        Catch ex As Exception

                        End Try
                    Next

                    Dim dspCrAmtNd As XmlNodeList = dsp_Vch_LedNode.SelectNodes("DSPVCHCRAMT")
                    For Each crAmtNode As XmlNode In dspCrAmtNd
                        Try
                            CrAmtValue = crAmtNode.InnerText

                            CrAmtArraylist.Add(CrAmtValue)

                        Catch ex As Exception

                        End Try
                    Next

                    Try
                        ' The narration list relies on the empty elements inserted earlier to stay
                        ' in step with the others. An empty narration is stored as "-".
                        Dim vchLedNarExplNd As XmlNodeList = dsp_Vch_LedNode.SelectNodes("VCHLEDNARREXPLOSION")
                        For Each narrNode As XmlNode In vchLedNarExplNd
                            Try
                                If narrNode.InnerText <> "" Then
                                    NarrValue = narrNode.InnerText

                                Else
                                    NarrValue = "-"
                                End If
                                NarrArraylist.Add(NarrValue)

                            Catch ex As Exception

                            End Try
                        Next
                    Catch ex As Exception

                    End Try


                    ' One grid row is added per DSPVCHDATE element. When another list is shorter,
                    ' ArrayList.Item throws ArgumentOutOfRangeException for that index; the Catch
                    ' swallows it and the cell stays empty, so rows are not dropped for missing
                    ' values.
                    For i = 0 To dspVchDate.Count - 1
                        DGV_LedVch_Summary.Rows.Add()

                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(0).Value = DateArraylist.Item(i)

                        Catch ex As Exception

                        End Try

                        Try
                            ' Ledger is set back to the selected name, so column 1 shows the name
                            ' as selected rather than its escaped form.
                            Ledger = Selected_StockItem
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(1).Value = Ledger

                        Catch ex As Exception

                        End Try

                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(2).Value = LedgerArraylist.Item(i)

                        Catch ex As Exception

                        End Try

                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(3).Value = LedgerTypeArraylist.Item(i)

                        Catch ex As Exception

                        End Try

                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(4).Value = VchNumArraylist.Item(i)
                        Catch ex As Exception

                        End Try

                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(5).Value = DrAmtArraylist.Item(i)

                        Catch ex As Exception

                        End Try

                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(6).Value = CrAmtArraylist.Item(i)

                        Catch ex As Exception

                        End Try

                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(7).Value = NarrArraylist.Item(i)

                        Catch ex As Exception

                        End Try
                    Next

                Next

            Catch ex As Exception

            End Try
' Reached both after parsing and directly from the empty-envelope case.
Response:

            GFName = "Ledger_Voucher"

            ' With no rows there is nothing to paste, so sheet creation and layout are skipped.
            If DGV_LedVch_Summary.RowCount = 0 Then
                GoTo Ending
            End If

            Dim newWorksheet As Object

            ' The new sheet goes after the active one and becomes active. Every ActiveSheet call
            ' below acts on it until another sheet is selected.
            newWorksheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

            Dim str1 As String = GFName
            Try
                ' The sheet name comes from GlobalVariable1.ListOfSheetNames for GFName. If that
                ' call or the rename fails, the sheet keeps the name Excel gave it.
                SheetFileName = GlobalVariable1.ListOfSheetNames(str1)
                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName

            Catch ex As Exception

            End Try

            Try
                ' GlobalVariable1.Delimiters runs before the paste; its failures are ignored.
                GlobalVariable1.Delimiters()
            Catch ex As Exception

            End Try

            Dim i1 As Integer = 0

            ' Row 1 gets the grid's header texts, one per column, starting at column A. The grid
            ' data itself is pasted from row 2.
            For i1 = 0 To DGV_LedVch_Summary.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i1 + 1) = DGV_LedVch_Summary.Columns(i1).HeaderText.ToString
            Next

            Dim objSheet As Object
            Dim missing As Object
            objSheet = Globals.ThisAddIn.Application.ActiveSheet
            missing = Type.Missing

            objSheet.Range("A1", missing).EntireRow.Font.Bold = True

            ' Headers are left out of the clipboard copy, since row 1 already holds them. The text
            ' is taken as Unicode so non-ASCII letters in names survive the paste.
            DGV_LedVch_Summary.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            DGV_LedVch_Summary.SelectAll()
            Dim dataObj As DataObject = DGV_LedVch_Summary.GetClipboardContent()
            If dataObj IsNot Nothing Then
                Dim dataObjAsString As String

                dataObjAsString = TryCast(dataObj.GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(dataObjAsString, TextDataFormat.UnicodeText)

            End If

            ' The paste target starts at A2 and spans the grid's column count. Its last row is
            ' RowCount + 1 because row 1 is the header, so 10 grid rows fill rows 2 to 11.
            objSheet.Range("A2:" & ConvertToLetter(DGV_LedVch_Summary.ColumnCount) & CStr(DGV_LedVch_Summary.RowCount + 1), missing).Select()
            objSheet.Paste()
            ' Clearing the clipboard after the paste leaves no grid text behind.
            Clipboard.Clear()

            ' objSheet is released here, so later steps go through ActiveSheet instead.
            releaseObject1(objSheet)

            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft

            ' Selecting row 2 before setting FreezePanes freezes the rows above it, which keeps
            ' the header row visible while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

            Dim count As Object
            ' Each used column wider than 80 is capped at 80 and set to wrap text, so long values
            ' grow in height instead of width.
            For count = 0 To (Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1)
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, count + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, count + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, count + 1).select()
            Next

' Reached from the empty-grid check as well as after layout.
Ending:

            GlobalVariable1.FreezeHeaderRow()

            ' With no rows, or after an empty reply, only the CDate wrapper clean-up is tried.
            ' Control then jumps to CheckColumnName, which closes the form when RowCount is 0.
            If DGV_LedVch_Summary.RowCount = 0 Or Validation = "Yes" Then
                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select
                    Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=XlLookAt.xlPart, _
                        SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                        ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=XlLookAt.xlPart, _
                        SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                        ReplaceFormat:=False)
                Catch ex As Exception

                End Try

                GoTo CheckColumnName
            End If


            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select
            ' Excel's Replace on column A removes the "CDate('" prefix and the "')" suffix added
            ' during parsing, using partial matching, and leaves the date text the reply gave.
            Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=XlLookAt.xlPart, _
                SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                ReplaceFormat:=False)
            Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=XlLookAt.xlPart, _
                SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                ReplaceFormat:=False)

            Try
                GlobalVariable1.HormoniseColName()
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.Range("D2:F2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft


                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try

            Try
                ' As pasted, column H holds the grid's eighth column (Cells(7), the narration
                ' list). It is deleted here, before the Comma style is applied to F and G.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("H:H").EntireColumn.Delete
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").EntireColumn.Select
                ' F and G received grid cells 5 and 6, the two amount lists, and get Excel's
                ' built-in Comma style.
                Globals.ThisAddIn.Application.Selection.Style = "Comma"

            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Globals.ThisAddIn.Application.Selection.EntireRow.Select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            Catch ex As Exception

            End Try

            Try
                ' Rows whose column D is blank are removed. SpecialCells raises an error when no
                ' cell matches, and the Catch absorbs it, so a sheet without blanks is left as it
                ' is.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("D").SpecialCells(XlCellType.xlCellTypeBlanks).EntireRow.Delete
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Select()
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                ' This sort targets the sheet named by LedgerName1, which need not be the active
                ' one. If no sheet has that name, the lookup throws and the sort is skipped. The
                ' keys are columns A, D and E in that order, all ascending, with row 1 treated as
                ' a header.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Clear
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application("A2:A1048576"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application("D2:D1048576"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application("E2:E1048576"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)

                With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort
                    .SetRange(Globals.ThisAddIn.Application("A1:XFD1048576"))
                    .Header = XlYesNoGuess.xlYes
                    .MatchCase = False
                    .Orientation = XlSortOrientation.xlSortColumns
                    .SortMethod = XlSortMethod.xlPinYin
                    .Apply()
                End With
            Catch ex As Exception

            End Try

            Try
                ' Removes the file written by GetNewXMLFile when the in-memory parse failed. When
                ' the file does not exist, nothing happens.
                If IO.File.Exists(pfFolderPath + "\WINCER\T_CAAT\test_Db.XML") Then
                    IO.File.Delete(pfFolderPath + "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try

' Reached directly from the empty-result path as well as after formatting.
CheckColumnName:
            If DGV_LedVch_Summary.RowCount = 0 Then
                GlobalVariable1.EndProgressBar()
                ' An empty result closes the form here, and the sub ends without any further sheet
                ' work.
                Me.Close()
                Exit Sub
            End If
            Try
                GlobalVariable1.EndProgressBar()

                ' TL_DeleteColumn runs before the Narration search. Any failure inside this Try
                ' skips the rest of this column clean-up.
                TL_DeleteColumn()

                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select
                    ' Row 1 is searched for a cell whose whole formula text is "Narration",
                    ' ignoring case. If none is found, Find returns Nothing and Select throws, so
                    ' no column is deleted. Otherwise the column is derived from the found cell's
                    ' address by REMOVEALPHA and deleted.
                    Globals.ThisAddIn.Application.Selection.Find(What:="Narration", After:=Globals.ThisAddIn.Application.ActiveCell _
                            , LookIn:=XlFindLookIn.xlFormulas, LookAt:=XlLookAt.xlWhole _
                            , SearchOrder:=XlSearchOrder.xlByRows, SearchDirection:=XlSearchDirection.xlNext _
                            , MatchCase:=False, SearchFormat:=False).Select

                    Dim ColName As String = Globals.ThisAddIn.Application.Selection.Address

                    ColName = REMOVEALPHA(ColName)
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(ColName & ":" & ColName & "").EntireColumn.Delete
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select

                Catch ex As Exception

                End Try

            Catch ex As Exception

            End Try

            Try
                GlobalVariable1.HormoniseColName()
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            GlobalVariable1.EndProgressBar()

            ' Close does not end this sub. Once it returns, execution leaves the outer Try and
            ' continues with the trailing steps below on the active sheet.
            Me.Close()
        Catch ex As Exception

        End Try

        ' A failure inside the outer Try also arrives here, such as a Nothing reply reaching
        ' Clipboard.SetText. With no rows, there is nothing left to format.
        If DGV_LedVch_Summary.RowCount = 0 Then
            GlobalVariable1.EndProgressBar()
            Exit Sub
        End If

        ' Del_EmpCol runs before the VchNumber lookup, so that lookup works on the columns it
        ' leaves.
        Del_EmpCol()

        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()

        Try
            Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select
            ' The column whose header is exactly "VchNumber" is set to the General number format.
            ' If the header is missing, the Catch just reselects A1.
            Globals.ThisAddIn.Application.Selection.Find(What:="VchNumber", After:=Globals.ThisAddIn.Application.ActiveCell _
                    , LookIn:=XlFindLookIn.xlFormulas, LookAt:=XlLookAt.xlWhole _
                    , SearchOrder:=XlSearchOrder.xlByRows, SearchDirection:=XlSearchDirection.xlNext _
                    , MatchCase:=False, SearchFormat:=False).Select

            Dim ColName As String = Globals.ThisAddIn.Application.Selection.Address

            ColName = GlobalVariable1.REMOVEALPHA(ColName)
            Globals.ThisAddIn.Application.ActiveSheet.Columns(ColName & ":" & ColName & "").Select
            Globals.ThisAddIn.Application.Selection.NumberFormat = "General"

            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select

        Catch ex As Exception
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select

        End Try

        Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()

        Dim Sheet_Name As String = Nothing

        ' The active sheet's name is saved so the same sheet can be selected again before the
        ' second Narration search.
        Sheet_Name = Globals.ThisAddIn.Application.ActiveSheet.Name

        Try
            Dim SName As String = Globals.ThisAddIn.Application.ActiveSheet.Name

            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

            ' The same three-key sort as before is applied, this time to the active sheet by its
            ' own name, so it takes effect even when LedgerName1 names another sheet.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SName).Sort.SortFields.Clear
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SName).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application("A2:A1048576"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SName).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application("D2:D1048576"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SName).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application("E2:E1048576"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)

            With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SName).Sort
                .SetRange(Globals.ThisAddIn.Application("A1:XFD1048576"))
                .Header = XlYesNoGuess.xlYes
                .MatchCase = False
                .Orientation = XlSortOrientation.xlSortColumns
                .SortMethod = XlSortMethod.xlPinYin
                .Apply()
            End With
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").EntireColumn.Select
                Globals.ThisAddIn.Application.Selection.Style = "Comma"

            Catch ex As Exception

            End Try

            Try
                ' Columns D to G are cut and inserted before C, which shifts C to the right.
                ' Traced on headers A B C D E F G, the order becomes A B D E F G C. These calls go
                ' through Application.Columns, so they act on the active sheet.
                Globals.ThisAddIn.Application.Columns("D:G").Select
                Globals.ThisAddIn.Application.Selection.Cut
                Globals.ThisAddIn.Application.Columns("C:C").Select
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlToRight)
                Globals.ThisAddIn.Application.Range("A2").Select

            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try

        Try
            Dim SheetName As String = Nothing
            SheetName = Sheet_Name

            ' Selecting by the saved name returns to the ledger sheet even if an earlier step left
            ' another sheet active.
            Globals.ThisAddIn.Application.Sheets(SheetName & "").Select()

            Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select
            ' A second search for a "Narration" header deletes that column if one is still in row
            ' 1 after the moves above. No match throws, and the error is ignored.
            Globals.ThisAddIn.Application.Selection.Find(What:="Narration", After:=Globals.ThisAddIn.Application.ActiveCell _
                    , LookIn:=XlFindLookIn.xlFormulas, LookAt:=XlLookAt.xlWhole _
                    , SearchOrder:=XlSearchOrder.xlByRows, SearchDirection:=XlSearchDirection.xlNext _
                    , MatchCase:=False, SearchFormat:=False).Select

            Dim ColName As String = Globals.ThisAddIn.Application.Selection.Address

            ColName = REMOVEALPHA(ColName)
            Globals.ThisAddIn.Application.ActiveSheet.Columns(ColName & ":" & ColName & "").EntireColumn.Delete
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select

        Catch ex As Exception

        End Try

        Globals.ThisAddIn.Application.Columns.AutoFit()

        Dim strName As String = Selected_StockItem

        ' The sheet is named after the selected ledger, with REMOVEALPHANUMERIC applied and spaces
        ' turned into underscores. Excel rejects names longer than 31 characters, names with
        ' certain characters and names already used in the workbook, and a rejection sends control
        ' to the Catch.
        strName = REMOVEALPHANUMERIC(strName)

        Try
            strName = strName.Replace(" ", "_")
            Globals.ThisAddIn.Application.ActiveSheet.Name = strName
        Catch ex As Exception
            ' The retry appends the current second, 0 to 59; for example, "Cash" taken at second 7
            ' becomes "Cash_7". If this attempt also fails, the sheet keeps its current name.
            strName = strName.Replace(" ", "_")
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = strName & "_" & DateAndTime.Now.Second
            Catch ex2 As Exception

            End Try
        End Try

        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
        GlobalVariable1.EndProgressBar()

    End Sub

    ''' <summary>
    ''' Escapes a ledger name for the LEDGERNAME element. SecurityElement.Escape first turns the
    ''' five XML markup characters into entities. The loop then copies ASCII characters unchanged
    ''' and writes each character above 127 as a decimal reference. A valid surrogate pair is
    ''' combined into one code point, so U+1F600 becomes "&amp;#128512;" rather than two references.
    ''' </summary>
    Private Function EscapeLedgerName(ByVal name As String) As String
        Dim s As String = SecurityElement.Escape(name)
        Dim sb As New StringBuilder()
        Dim i As Integer = 0
        Do While i < s.Length
            ' Entities produced by Escape are made of ASCII characters, so the loop copies them
            ' unchanged and never escapes an ampersand twice. A lone surrogate fails this test and
            ' goes to the next branch, which writes it as its own 16-bit value.
            If Char.IsSurrogatePair(s, i) Then
                sb.Append("&#" & Char.ConvertToUtf32(s, i) & ";")
                i += 2
            ElseIf Convert.ToInt32(s.Chars(i)) > 127 Then
                sb.Append("&#" & Convert.ToInt32(s.Chars(i)) & ";")
                i += 1
            Else
                sb.Append(s.Chars(i))
                i += 1
            End If
        Loop
        Return sb.ToString()
    End Function
End Class
