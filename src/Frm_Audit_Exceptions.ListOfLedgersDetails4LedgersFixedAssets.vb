' Pulls the voucher lines for each checked ledger from an external accounting data service and
' turns them into a formatted Excel worksheet. For each checked name, the code escapes the name
' for XML and builds an export request in the shared RequestXML field. It then calls
' Response_TallyRequest, repairs accented letters in the reply, cleans the text and reads the
' children of the ENVELOPE root into parallel lists, adding one grid row per voucher date. Once
' all ledgers are done, the grid DGV_LedVch_Summary goes through the clipboard into a new sheet
' after the active one. That sheet is then aligned, sorted and filtered on amount, and the columns
' for group options left unchecked are removed. The Excel steps act on the active sheet and the
' current selection, so each step depends on the step before it leaving the right sheet and cells
' selected.
Imports System.Runtime.InteropServices
Imports Mixpanel
Imports Microsoft.Office.Tools.Excel
Imports Microsoft.Office.Interop.Excel

Imports System.IO
Imports System.Xml
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Data.DataTableExtensions
Imports System.Management
Imports System.Security.Cryptography
Imports System.Text.Encoding
Imports System.Text.RegularExpressions

Partial Public Class Frm_Audit_Exceptions
    Inherits System.Windows.Forms.Form
    ''' <summary>The running add-in, which this class's code reads as ThisAddIn.Application.</summary>
    Private Shared ReadOnly Property ThisAddIn As ThisAddIn
        Get
            Return Globals.ThisAddIn
        End Get
    End Property

    ''' <summary>
    ''' Needs an active workbook in the host Excel application, at least seven columns in
    ''' DGV_LedVch_Summary (cells 0 to 6 are filled per row), and the year values gReMinVal and
    ''' GlobalVariable1.gReMaxVal. A ledger whose reply fails to parse or fill the grid is added to
    ''' NoRecord_All and skipped. An exception from the request step ends the whole method with a
    ''' message box.
    ''' </summary>
    Private Sub ListOfLedgersDetails4LedgersFixedAssets()


        ' Screen updating and alerts stay off for the whole run, so the many sheet additions,
        ' deletions and selections below neither redraw the window nor ask for confirmation. Only
        ' the no-response path turns ScreenUpdating back on in this method.
        ThisAddIn.Application.ScreenUpdating = False
        ThisAddIn.Application.DisplayAlerts = False

        Try
            ' Any error from SelectAll is ignored; the loop below works only on whatever items are
            ' checked once it returns.
            SelectAll(Chk_ListOfLedgers)

        Catch ex As Exception

        End Try

        ' Rows are added directly to the grid for each ledger, so the grid starts empty and
        ' unbound. Everything left in it after the loop is what gets pasted to the sheet, and its
        ' row count decides which of the two sheet branches runs.
        DGV_LedVch_Summary.Rows.Clear()
        DGV_LedVch_Summary.DataSource = Nothing

        Dim temp_res As String

        ' The progress bar started here is ended before each ledger's parsing step, again when a
        ' ledger fails, and when the grid stays empty.
        StartProgressBar1()

        temp_res = Nothing
        ' RequestXML is a shared field. Because it is cleared here, the first ledger's request
        ' stays Nothing if neither radio button is checked.
        RequestXML = Nothing

        Try

            ' Each checked item is handled on its own: its name is escaped, a request is sent, and
            ' the reply is cleaned, parsed and added to the grid. A parse failure moves on to the
            ' next item, while a failure in the request step leaves the method.
            For Each item In Chk_ListOfLedgers.CheckedItems

                ' Ledger and SelectedLedgerName are not declared in this method, so they are state
                ' shared with the rest of the class or module, and both keep the last ledger
                ' handled once the loop ends.
                Ledger = item.ToString()

                ' Each check below runs in turn, so every listed character found is replaced. "&",
                ' "<" and ">" are escaped because the name is pasted into XML text. Double quotes
                ' are dropped. Each listed accented letter becomes a numeric character reference,
                ' for example "Â" becomes "&#194;", and all its occurrences are replaced.
                If Ledger.Contains("&") Then
                    Try
                        ' The ampersand must be escaped before the steps below, because they add
                        ' text that starts with "&". In the other order, "<" would first become
                        ' "&lt;" and then "&amp;lt;", and every "&#194;"-style reference would be
                        ' broken the same way.
                        Ledger = Ledger.Replace("&", "&amp;")
                    Catch ex As Exception
                    End Try
                End If
                ' Angle brackets are escaped so that a name such as "A<B" arrives as the text
                ' "A&lt;B" inside LEDGERNAME instead of opening a tag.
                Ledger = Ledger.Replace("<", "&lt;").Replace(">", "&gt;")
                If Ledger.Contains("""") Then
                    Try
                        Ledger = Ledger.Replace("""", "")
                    Catch ex As Exception
                    End Try
                End If
                ' Letters outside this list are sent as they are. The reply repair further down
                ' looks for these same references, in this same order.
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

                ' SelectedLedgerName receives the escaped form, references included, not the name
                ' as it appears in the checked list.
                SelectedLedgerName = Ledger
                Try

                    ' Both branches build the same request: a voucher export for this ledger from
                    ' 1 April of gReMinVal to 31 March of GlobalVariable1.gReMaxVal. For example,
                    ' years 2020 and 2022 give SVFROMDATE 01/04/2020 and SVTODATE 31/03/2022. If
                    ' neither button is checked, RequestXML keeps the previous ledger's request.
                    If Rb_TallyGateway.Checked = True Then
                        RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Ledger Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><LEDGERNAME>" & Ledger & "</LEDGERNAME></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Ledger Vouchers"" ISMODIFY=""Yes""><ADD> SET:ExplodeVNum :""Yes""</ADD><ADD> SET: ExplodeFlag :""No""</ADD><ADD> SET: SVFROMDATE :""01/04/" & gReMinVal & """</ADD><ADD> SET: SVTODATE :""31/03/" & GlobalVariable1.gReMaxVal & """</ADD><ADD> SET:ExplodeNarrFlag :""No""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                    ElseIf Rb_Custom.Checked Then

                        RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Ledger Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><LEDGERNAME>" & Ledger & "</LEDGERNAME></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Ledger Vouchers"" ISMODIFY=""Yes""><ADD> SET:ExplodeVNum :""Yes""</ADD><ADD> SET: ExplodeFlag :""No""</ADD><ADD> SET: SVFROMDATE :""01/04/" & gReMinVal & """</ADD><ADD> SET: SVTODATE :""31/03/" & GlobalVariable1.gReMaxVal & """</ADD><ADD> SET:ExplodeNarrFlag :""No""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"

                    End If

                    temp_res = Nothing

                    ' Response_TallyRequest takes no arguments, and its string result is the reply
                    ' handled below. If it returns Nothing, the first unguarded use of temp_res
                    ' throws. The outer Catch then shows the message and the method returns
                    ' without building any sheet, even for ledgers already in the grid.
                    temp_res = Response_TallyRequest()

                    If Ledger.Contains("&#194;") Then
                        Try
                            temp_res = temp_res.Replace("?", "Â")
                        Catch ex As Exception
                        End Try
                        Try
                            temp_res = temp_res.Replace("�", "Â")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#264;") Then
                        Try
                            temp_res = temp_res.Replace("?", "Ĉ")
                        Catch ex As Exception
                        End Try
                        Try
                            temp_res = temp_res.Replace("�", "Ĉ")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#202;") Then
                        Try
                            temp_res = temp_res.Replace("?", "Ê")
                        Catch ex As Exception
                        End Try
                        Try
                            temp_res = temp_res.Replace("�", "Ê")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#284;") Then
                        Try
                            temp_res = temp_res.Replace("?", "Ĝ")
                        Catch ex As Exception
                        End Try
                        Try
                            temp_res = temp_res.Replace("�", "Ĝ")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#292;") Then
                        Try
                            temp_res = temp_res.Replace("?", "Ĥ")
                        Catch ex As Exception
                        End Try
                        Try
                            temp_res = temp_res.Replace("�", "Ĥ")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#206;") Then
                        Try
                            temp_res = temp_res.Replace("?", "Î")
                        Catch ex As Exception
                        End Try
                        Try
                            temp_res = temp_res.Replace("�", "Î")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#308;") Then
                        Try
                            temp_res = temp_res.Replace("?", "Ĵ")
                        Catch ex As Exception
                        End Try
                        Try
                            temp_res = temp_res.Replace("�", "Ĵ")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#212;") Then
                        Try
                            temp_res = temp_res.Replace("?", "Ô")
                        Catch ex As Exception
                        End Try
                        Try
                            temp_res = temp_res.Replace("�", "Ô")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#348;") Then
                        Try
                            temp_res = temp_res.Replace("?", "Ŝ")
                        Catch ex As Exception
                        End Try
                        Try
                            temp_res = temp_res.Replace("�", "Ŝ")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#219;") Then
                        Try
                            temp_res = temp_res.Replace("?", "Û")
                        Catch ex As Exception
                        End Try
                        Try
                            temp_res = temp_res.Replace("�", "Û")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#372;") Then
                        Try
                            temp_res = temp_res.Replace("?", "Ŵ")
                        Catch ex As Exception
                        End Try
                        Try
                            temp_res = temp_res.Replace("�", "Ŵ")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#374;") Then
                        Try
                            temp_res = temp_res.Replace("?", "Ŷ")
                        Catch ex As Exception
                        End Try
                        Try
                            temp_res = temp_res.Replace("�", "Ŷ")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#7824;") Then
                        Try
                            temp_res = temp_res.Replace("?", "Ẑ")
                        Catch ex As Exception
                        End Try
                        Try
                            temp_res = temp_res.Replace("�", "Ẑ")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#226;") Then
                        Try
                            temp_res = temp_res.Replace("?", "â")
                        Catch ex As Exception
                        End Try
                        Try
                            temp_res = temp_res.Replace("�", "â")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#265;") Then
                        Try
                            temp_res = temp_res.Replace("?", "ĉ")
                        Catch ex As Exception
                        End Try
                        Try
                            temp_res = temp_res.Replace("�", "ĉ")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#234;") Then
                        Try
                            temp_res = temp_res.Replace("?", "ê")
                        Catch ex As Exception
                        End Try
                        Try
                            temp_res = temp_res.Replace("�", "ê")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#285;") Then
                        Try
                            temp_res = temp_res.Replace("?", "ĝ")
                        Catch ex As Exception
                        End Try
                        Try
                            temp_res = temp_res.Replace("�", "ĝ")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#293;") Then
                        Try
                            temp_res = temp_res.Replace("?", "ĥ")
                        Catch ex As Exception
                        End Try
                        Try
                            temp_res = temp_res.Replace("�", "ĥ")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#238;") Then
                        Try
                            temp_res = temp_res.Replace("?", "î")
                        Catch ex As Exception
                        End Try
                        Try
                            temp_res = temp_res.Replace("�", "î")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#309;") Then
                        Try
                            temp_res = temp_res.Replace("?", "ĵ")
                        Catch ex As Exception
                        End Try
                        Try
                            temp_res = temp_res.Replace("�", "ĵ")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#244;") Then
                        Try
                            temp_res = temp_res.Replace("?", "ô")
                        Catch ex As Exception
                        End Try
                        Try
                            temp_res = temp_res.Replace("�", "ô")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#349;") Then
                        Try
                            temp_res = temp_res.Replace("?", "ŝ")
                        Catch ex As Exception
                        End Try
                        Try
                            temp_res = temp_res.Replace("�", "ŝ")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#251;") Then
                        Try
                            temp_res = temp_res.Replace("?", "û")
                        Catch ex As Exception
                        End Try
                        Try
                            temp_res = temp_res.Replace("�", "û")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#373;") Then
                        Try
                            temp_res = temp_res.Replace("?", "ŵ")
                        Catch ex As Exception
                        End Try
                        Try
                            temp_res = temp_res.Replace("�", "ŵ")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#375;") Then
                        Try
                            temp_res = temp_res.Replace("?", "ŷ")
                        Catch ex As Exception
                        End Try
                        Try
                            temp_res = temp_res.Replace("�", "ŷ")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#7825;") Then
                        Try
                            temp_res = temp_res.Replace("?", "ẑ")
                        Catch ex As Exception
                        End Try
                        Try
                            temp_res = temp_res.Replace("�", "ẑ")
                        Catch ex As Exception
                        End Try
                    Else
                        temp_res = temp_res.Replace("?", "")
                    End If

                    ' A reply containing an empty ENVELOPE pair sets Validation to "Yes" and skips
                    ' the ledger with no rows and no message. Any other reply sets Validation to
                    ' "No" and runs HttpReplace, whose errors are ignored.
                    If temp_res.Contains("<ENVELOPE></ENVELOPE>") Then
                        Validation = "Yes"
                        Continue For
                    Else
                        Validation = "No"
                        Try
                            HttpReplace()
                        Catch ex As Exception
                        End Try
                    End If


                Catch ex As Exception
                    ' The method returns from inside the loop here, so the ledgers after this one
                    ' are never requested and no worksheet is written.
                    EndProgressBar()
                    ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show("No response received from Tally", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    EndProgressBar()

                    Exit Sub
                End Try

                Try
                    ' HttpReplace runs again for every ledger that reaches this point, again with
                    ' any error ignored.
                    HttpReplace()
                Catch ex As Exception
                End Try

                Dim xml As String
                xml = Nothing
                xml = RTxt_XML.Text

                ' xml ends up holding the reply text, which is what the cleaning steps below work
                ' on.
                xml = temp_res

                Dim data As Object

                ' The reply is placed on the clipboard, and a new worksheet is added after the
                ' active sheet. That new sheet becomes the active one and is deleted again further
                ' down, once the text has been cleaned.
                Clipboard.SetText(xml)

                data = ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, ThisAddIn.Application.ActiveWorkbook.Sheets(ThisAddIn.Application.ActiveSheet.name))

                Try
                    Try
                        ' Line breaks become spaces so that the tag patterns below can match
                        ' across what were separate lines. CR and LF each become one space.
                        xml = xml.Replace(vbCr, " ")
                    Catch ex As Exception
                    End Try

                    Try
                        xml = xml.Replace(Chr(10), " ")
                    Catch ex As Exception
                    End Try

                    ' Grid rows are counted from the DSPVCHDATE elements, so empty date elements
                    ' are removed here rather than turned into rows.
                    If xml.Contains("<DSPVCHDATE></DSPVCHDATE>") Then
                        xml = xml.Replace("<DSPVCHDATE></DSPVCHDATE>", "")
                    End If

                    ' Every DSPVCHCRAMT closing tag gets an empty VCHLEDNARREXPLOSION pair after
                    ' it. The next step takes that pair back out where a real VCHLEDNARREXPLOSION
                    ' already follows, and that match needs exactly six spaces between them. For
                    ' example, a closing tag followed by CR, LF and four spaces of indentation
                    ' gives six spaces, so the inserted pair is removed there.
                    If xml.Contains("</DSPVCHCRAMT>") Then
                        xml = xml.Replace("</DSPVCHCRAMT>", "</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>")
                    End If
                    If xml.Contains("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>") Then
                        xml = xml.Replace("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>", "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>")
                    End If


                Catch ex As Exception
                End Try

                ' temp_res now holds the cleaned text, and the steps that follow work on it. The
                ' regex step further down runs only when it is not empty.
                temp_res = xml

                Try
                    ' Every double quote in the reply is removed, not only those in values, and
                    ' the surrounding white space is trimmed before parsing.
                    temp_res = temp_res.Replace(ControlChars.Quote, "").Trim()
                Catch ex As Exception

                End Try

                Try
                    ' The clipboard copy of the reply is no longer needed once the text is held in
                    ' temp_res, and any clipboard error is ignored.
                    Clipboard.Clear()
                Catch ex As Exception

                End Try
                Try
                    ThisAddIn.Application.DisplayAlerts = False
                    ' The worksheet added above is still the active one, so this removes it. With
                    ' DisplayAlerts off, Excel does not ask for confirmation.
                    ThisAddIn.Application.ActiveSheet.Delete()
                Catch ex As Exception
                End Try

                EndProgressBar()

                ' The message uses Ledger as it stands at this point, so escaped text shows up in
                ' it. For example, a ledger named A & B is shown as "A &amp; B".
                WINCER_PF.processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")

                ' In Visual Basic a String compared with = Nothing is also true for "", so an
                ' empty reply skips the regex step as well.
                If temp_res = Nothing Then
                    EndProgressBar()
                Else
                    Try
                        Dim original As [String] = temp_res
                        ' This removes the encoded CR and LF forms and &quot; entities. Example:
                        ' "A&#13;&#10;B" becomes "AB".
                        Dim matchWhitespace As New Regex( _
                            "&#13;&#10;|&#10;|&#13;|&quot;", _
                            RegexOptions.Compiled)

                        Dim replaced As [String] = matchWhitespace.Replace(original, "")
                        temp_res = replaced

                    Catch ex As Exception
                    End Try

                End If

                Try
                    ' Chr(5) is a control character that XML 1.0 does not allow in a document, so
                    ' it is turned into a space before the load below.
                    temp_res = temp_res.Replace(Chr(5), " ")
                Catch ex As Exception

                End Try

                Try

                    '' Note: This Xml Document is not declare globally. If want to do so, Please do and check variable.
                    Dim xmlDoc As New XmlDocument()

                    Try
                        ' If the text does not load, GetNewXMLFile receives it and the document is
                        ' loaded instead from test_Db.XML under pfFolderPath. If that second load
                        ' also fails, the outer Catch lists the ledger in NoRecord_All. The file
                        ' is deleted only in the branch that writes the data sheet.
                        xmlDoc.Load(New StringReader(temp_res))
                    Catch ex As Exception

                        GetNewXMLFile(temp_res)

                        xmlDoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                    End Try

                    Try
                        temp_res = temp_res.Replace("&amp:", "&")
                    Catch ex As Exception

                    End Try

                    Dim ledger_Nodes As XmlNodeList
                    ' A path that starts with /ENVELOPE can only match the root element. This list
                    ' therefore holds one node when the root is ENVELOPE and none otherwise, and
                    ' with none, no rows are added for this ledger.
                    ledger_Nodes = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE")

                    Dim str_VchDspDate As String = Nothing
                    ' The lists are created fresh for each ledger, inside the Try. They are filled
                    ' in document order and read by the same index below, so entry n of each list
                    ' goes into the row of the nth date. arr_VchTypeName receives DSPVCHLEDACCOUNT
                    ' text and arr_VchNo receives DSPVCHTYPE text.
                    Dim arr_VchSlNo As New ArrayList
                    Dim str_VchLedName As String = Nothing
                    Dim arr_VchTypeName As New ArrayList
                    Dim str_VchType As String = Nothing
                    Dim arr_VchNo As New ArrayList
                    Dim str_VchTypeNo As String = Nothing
                    Dim arr_VchExpLvchNo As New ArrayList
                    Dim str_VchExpLvchNo As String = Nothing
                    Dim arr_VchDrAmt As New ArrayList
                    Dim str_VchDrAmt As String = Nothing
                    Dim arr_VchCrAmt As New ArrayList
                    Dim str_VchCrAmt As String = Nothing

                    For Each Xno As XmlNode In ledger_Nodes
                        Dim ilCnt As Integer = 0
                        ' SelectNodes with a bare element name finds only the direct children of
                        ' ENVELOPE, so nested elements with the same name are not counted.
                        Dim VchDspDate As XmlNodeList = Xno.SelectNodes("DSPVCHDATE")
                        For Each Xnode As XmlNode In VchDspDate
                            Try
                                str_VchDspDate = Xnode.InnerText
                                ' Each date text is stored wrapped, so the text D becomes
                                ' CDate('D'). The wrapper travels into column A of the sheet and
                                ' is stripped there by two Replace calls after the paste.
                                str_VchDspDate = "CDate(" & "'" & str_VchDspDate & "'" & ")"
                                arr_VchSlNo.Add(str_VchDspDate)
                            Catch

                            End Try
                        Next

                        Dim VchNumber1 As XmlNodeList = Xno.SelectNodes("DSPVCHLEDACCOUNT")
                        For Each Xnode1 As XmlNode In VchNumber1
                            Try

                                str_VchLedName = Xnode1.InnerText
                                arr_VchTypeName.Add(str_VchLedName)
                            Catch

                            End Try
                        Next

                        Dim VchNumber01 As XmlNodeList = Xno.SelectNodes("DSPVCHTYPE")
                        For Each Xnode01 As XmlNode In VchNumber01
                            Try
                                ' An empty voucher type becomes "-" so that this list keeps one
                                ' entry per element. Column D is later checked for blanks, and "-"
                                ' does not count as blank there.
                                If Not Xnode01.InnerText = "" Then
                                    str_VchType = Xnode01.InnerText
                                Else
                                    str_VchType = "-"
                                End If
                                arr_VchNo.Add(str_VchType)
                            Catch

                            End Try
                        Next

                        Dim VchVchType As XmlNodeList = Xno.SelectNodes("DSPEXPLVCHNUMBER")
                        For Each Xnode02 As XmlNode In VchVchType
                            Try
                                If Not Xnode02.InnerText = "" Then
                                    str_VchTypeNo = Xnode02.InnerText.Trim
                                    ' The text is trimmed first. Text of seven characters or more
                                    ' loses six leading characters and the last one; shorter text
                                    ' is kept as it is, so this list stays in step with the others.
                                    ' Example: "abcdef123)" gives "123".
                                    If str_VchTypeNo.Length > 6 Then
                                        str_VchTypeNo = str_VchTypeNo.Remove(0, 6).Trim
                                        str_VchTypeNo = str_VchTypeNo.Remove(str_VchTypeNo.Length - 1)
                                    End If
                                Else
                                    ' An empty number becomes "-" for the same reason, keeping
                                    ' this list the same length as the others.
                                    str_VchTypeNo = "-"
                                End If
                                arr_VchExpLvchNo.Add(str_VchTypeNo)
                            Catch

                            End Try
                        Next

                        Dim VchDrAmt As XmlNodeList = Xno.SelectNodes("DSPVCHDRAMT")
                        For Each Xnode3 As XmlNode In VchDrAmt
                            Try
                                str_VchDrAmt = Xnode3.InnerText
                                ' Minus signs are removed from the debit text, so "-1,500.00"
                                ' becomes "1,500.00".
                                str_VchDrAmt = str_VchDrAmt.Replace("-", "")
                                arr_VchDrAmt.Add(str_VchDrAmt)
                            Catch

                            End Try
                        Next

                        Dim VchCrAmt As XmlNodeList = Xno.SelectNodes("DSPVCHCRAMT")
                        For Each Xnode4 As XmlNode In VchCrAmt
                            Try
                                str_VchCrAmt = Xnode4.InnerText
                                ' Credit text keeps its sign and is added even when empty, so this
                                ' list has one entry per DSPVCHCRAMT element.
                                arr_VchCrAmt.Add(str_VchCrAmt)
                            Catch

                            End Try
                        Next

                        ' One grid row is added per DSPVCHDATE element. If any list is shorter
                        ' than the date count, Item throws for the missing index, the Catch
                        ' swallows it and that cell stays empty.
                        For [iS] As Integer = 0 To VchDspDate.Count - 1
                            DGV_LedVch_Summary.Rows.Add()
                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(0).Value = arr_VchSlNo.Item([iS])
                            Catch ex As Exception

                            End Try
                            Try
                                ' Only "&lt;", "&gt;" and "&amp;" are turned back for display.
                                ' Accent references such as "&#194;" remain in the Ledger column.
                                Ledger = Ledger.Replace("&lt;", "<").Replace("&gt;", ">").Replace("&amp;", "&")
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(1).Value = Ledger
                            Catch ex As Exception

                            End Try
                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(2).Value = arr_VchTypeName.Item([iS])
                            Catch ex As Exception

                            End Try
                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(3).Value = arr_VchNo.Item([iS])
                            Catch ex As Exception

                            End Try
                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(4).Value = arr_VchExpLvchNo.Item([iS])
                            Catch ex As Exception

                            End Try
                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(5).Value = arr_VchDrAmt.Item([iS])
                            Catch ex As Exception

                            End Try
                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(6).Value = arr_VchCrAmt.Item([iS])
                            Catch ex As Exception

                            End Try
                        Next

                    Next


                Catch ex As Exception
                    ' Any failure while parsing or filling the grid for this ledger adds the name
                    ' to NoRecord_All, and the loop moves on to the next ledger. Ledger may
                    ' already have had "&amp;" turned back into "&" by this point.
                    NoRecord_All.Add(Ledger)

                    EndProgressBar()

                End Try

            Next
        Finally

        End Try

        ' If the grid is still empty after all ledgers, the result is a single sheet with only "No
        ' Records Found" in bold at A1, named the same way as the data sheet.
        If DGV_LedVch_Summary.RowCount() = 0 Then
            EndProgressBar()

            Dim data As Object

            data = ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, ThisAddIn.Application.ActiveWorkbook.Sheets(ThisAddIn.Application.ActiveSheet.name))
            Dim gfNameCC As String
            gfNameCC = GFName         ''Get Company Name
            Try
                ' The sheet name is "Vch_" plus what ListOfSheetNames returns for the company name
                ' held in GFName. If Excel refuses the name, for example because another sheet
                ' already has it, the error is ignored and the default name stays.
                SheetFileName = ListOfSheetNames(gfNameCC)
                ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
            Catch ex As Exception
            End Try


            ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"

            ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ThisAddIn.Application.Selection.Font.Bold = True
            ThisAddIn.Application.ActiveSheet.Columns.AutoFit()

        Else
            ' Validation is set back to "No" for the data sheet, whatever the last ledger's reply
            ' set it to.
            Validation = "No"
            Dim data As Object

            data = ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, ThisAddIn.Application.ActiveWorkbook.Sheets(ThisAddIn.Application.ActiveSheet.name))
            Dim gfNameCC As String
            gfNameCC = GFName         ''Get Company Name

            Try
                SheetFileName = ListOfSheetNames(gfNameCC)
                ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
            Catch ex As Exception
            End Try
            Try
                Delimiters()
            Catch ex As Exception
            End Try
            For i As Integer = 0 To DGV_LedVch_Summary.Columns.Count() - 1
                ' Row 1 gets the grid's header texts, one per grid column. The grid is copied
                ' without headers below, so the data starts at row 2 under matching headings.
                ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = DGV_LedVch_Summary.Columns(i).HeaderText.ToString
            Next

            data.Range("A1").EntireRow.Font.Bold = True
            ' This copy mode, together with SelectAll, makes GetClipboardContent return every grid
            ' cell as tab-separated Unicode text without the header row, which is then pasted into
            ' the sheet.
            DGV_LedVch_Summary.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            DGV_LedVch_Summary.SelectAll()

            Dim s As String = TryCast(DGV_LedVch_Summary.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
            System.Windows.Forms.Clipboard.SetText(s, System.Windows.Forms.TextDataFormat.UnicodeText)
            ' The paste target spans from A2 across ColumnCount columns and down RowCount rows.
            ' For example, with seven columns and ten rows, and if ConvertToLetter(7) gives G, the
            ' range is A2:G11.
            data.Range("A2:" & ConvertToLetter(DGV_LedVch_Summary.ColumnCount) & DGV_LedVch_Summary.RowCount + 1).Select()

            data.Paste()
            Clipboard.Clear()
            releaseObject1(data)
            data = Nothing

            ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            ThisAddIn.Application.ActiveSheet.columns.autofit()

            ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            ' Row 2 is selected before FreezePanes, so the freeze falls just above it and keeps
            ' the header row in view.
            ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter

            ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.Constants.xlCenter
            ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.font.bold = True


            ThisAddIn.Application.ActiveSheet.columns.autofit()
            Dim columnSize As Integer
            ' After AutoFit, any used column wider than 80 is set to 80 with wrap text on, so long
            ' text wraps instead of widening the sheet.
            For columnSize = 0 To (ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1)
                ThisAddIn.Application.ActiveSheet.cells(1, columnSize + 1).entirecolumn.select
                If ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    ThisAddIn.Application.Selection.ColumnWidth = 80

                    ThisAddIn.Application.ActiveSheet.cells(1, columnSize + 1).entirecolumn.WrapText = True
                End If
                ThisAddIn.Application.ActiveSheet.cells(1, columnSize + 1).select
            Next
            FreezeHeaderRow()

            If DGV_LedVch_Summary.RowCount = 0 Or Validation = "Yes" Then
                Exit Sub
            End If

            ThisAddIn.Application.DisplayAlerts = False
            ' Only column A is selected, so the CDate wrapper is removed there and nowhere else.
            ' Both patterns match part of a cell, so any other "')" text in column A is removed
            ' too.
            ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()

            '' Format all Rows created with CDate(), to a Date Format
            ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:= _
                   XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                   ReplaceFormat:=False)

            ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:= _
                   XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
            ReplaceFormat:=False)

            Try
                Call HormoniseColName()
            Catch ex As Exception
            End Try

            ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            ' Alignment is set per column after the header row: A right, B to D left, E to G
            ' right. Any error leaves the earlier alignment in place.
            Try
                ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                ThisAddIn.Application.Selection.entirecolumn.select
                ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                ThisAddIn.Application.ActiveSheet.Range("B2:D2").Select()
                ThisAddIn.Application.Selection.entirecolumn.select
                ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                ThisAddIn.Application.ActiveSheet.Range("E2:G2").Select()
                ThisAddIn.Application.Selection.entirecolumn.select
                ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception
            End Try

            Try
                ' At this point columns F and G hold the debit and credit texts, and both get the
                ' Comma style.
                ThisAddIn.Application.ActiveSheet.Columns("F:G").EntireColumn.Select()
                ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception
            End Try

            Try
                ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                ThisAddIn.Application.Selection.EntireRow.Select()
                ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception
            End Try

            Try
                ' Rows with a blank cell in column D are deleted. Column D gets "-" for empty
                ' voucher types, so a blank there means that row had no entry in that list. If
                ' there are no blanks, SpecialCells raises an error and nothing is deleted.
                ThisAddIn.Application.ActiveSheet.Columns("D").SpecialCells(Excel.XlCellType.xlCellTypeBlanks).EntireRow.Delete()
                ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception
            End Try

            Try
                ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                ' The sort runs on the worksheet named by LedgerName1, with keys A, D and E
                ' ascending and row 1 treated as a header. Its keys and range come from
                ' Application.Range, which refers to the active sheet. Any error, such as no sheet
                ' having that name, leaves the rows unsorted.
                With ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort
                    .SortFields.Clear()
                    .SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("A2:A1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
                    .SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("D2:D1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
                    .SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("E2:E1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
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
                Dim iC As Integer
                ' iC is the used row count, so rows 2 to iC are the data rows under the header.
                ' For example, a header and 40 data rows give iC = 41 and a selection of rows
                ' 2:41. With field 6 (column F) filtered to blanks, deleting whole rows removes
                ' those the filter shows.
                iC = ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count()
                ThisAddIn.Application.ActiveSheet.Rows("2" & ":" & iC & "").Select


                ThisAddIn.Application.ActiveSheet.Range("$A$1:$G$" & iC & "").AutoFilter(Field:=6, Criteria1:="=")


                ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlUp)

                Try
                    Dim j As Integer
                    j = ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count()

                    ' The same is done for column F values above 5000, using the row count left
                    ' after the first delete. An error here is ignored, and those rows then stay.
                    ThisAddIn.Application.ActiveSheet.Range("$A$1:$G$" & j & "").AutoFilter(Field:=6, Criteria1:=">5000", Operator:=Excel.XlAutoFilterOperator.xlAnd)
                    ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlUp)

                Catch ex As Exception
                End Try

                ThisAddIn.Application.ActiveSheet.Range("A1").Select
                ' Once the filter is cleared, column G is removed and F1 is renamed "Amount", so
                ' the sheet keeps only the debit figures.
                ThisAddIn.Application.ActiveSheet.ShowAllData()

                ThisAddIn.Application.ActiveSheet.Columns("G:G").Delete()

                ThisAddIn.Application.ActiveSheet.Range("F1").Select
                ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Amount"

                ThisAddIn.Application.ActiveSheet.Range("A1").Select
            Catch ex As Exception
            End Try

            Try
                ' ActShtName is set to the data sheet's name just before
                ' AddingParentAndPrimaryGroup runs, and that step runs only when either group
                ' option is checked. Errors in it are ignored.
                If Chk_Parent.Checked Or Chk_PrimaryGroup.Checked Then
                    ThisAddIn.Application.DisplayAlerts = False
                    ThisAddIn.Application.ScreenUpdating = False
                    ActShtName = ThisAddIn.Application.ActiveSheet.Name
                    AddingParentAndPrimaryGroup()
                End If

            Catch ex As Exception

            End Try

            ' For each option left unchecked, its two columns are found by exact header text in
            ' row 1 and deleted. If a header is not there, Find returns Nothing, the Select on it
            ' throws, and the Catch leaves the sheet as it is. REMOVEALPHA's result is used on
            ' both sides of the column range.
            If Not Chk_PrimaryGroup.Checked Then

                Try
                    ThisAddIn.Application.ActiveSheet.Rows("1:1").select
                    ThisAddIn.Application.Selection.Find(What:="CorrLN_PrimaryGroup", After:=ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas, _
                    LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, SearchDirection:=XlSearchDirection.xlNext, MatchCase:=False, _
                    SearchFormat:=False).Select

                    Dim s13 As String
                    s13 = ThisAddIn.Application.Selection.Address
                    s13 = REMOVEALPHA(s13)

                    ThisAddIn.Application.ActiveSheet.Columns((s13) & ":" & (s13) & "").Delete
                    ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception

                End Try

                Try
                    ThisAddIn.Application.ActiveSheet.Rows("1:1").select
                    ThisAddIn.Application.Selection.Find(What:="LN_PrimaryGroup", After:=ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas, _
                    LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, SearchDirection:=XlSearchDirection.xlNext, MatchCase:=False, _
                    SearchFormat:=False).Select

                    Dim s14 As String
                    s14 = ThisAddIn.Application.Selection.Address
                    s14 = REMOVEALPHA(s14)

                    ThisAddIn.Application.ActiveSheet.Columns((s14) & ":" & (s14) & "").Delete
                    ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception

                End Try

            End If
            ' This works the same way as the primary group step, here for the CorrLN_Parent and
            ' LN_Parent columns when the parent option is off.
            If Not Chk_Parent.Checked Then
                Try
                    ThisAddIn.Application.ActiveSheet.Rows("1:1").select
                    ThisAddIn.Application.Selection.Find(What:="CorrLN_Parent", After:=ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas, _
                    LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, SearchDirection:=XlSearchDirection.xlNext, MatchCase:=False, _
                    SearchFormat:=False).Select

                    Dim s15 As String
                    s15 = ThisAddIn.Application.Selection.Address
                    s15 = REMOVEALPHA(s15)

                    ThisAddIn.Application.ActiveSheet.Columns((s15) & ":" & (s15) & "").Delete
                    ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception

                End Try

                Try
                    ThisAddIn.Application.ActiveSheet.Rows("1:1").select
                    ThisAddIn.Application.Selection.Find(What:="LN_Parent", After:=ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas, _
                    LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, SearchDirection:=XlSearchDirection.xlNext, MatchCase:=False, _
                    SearchFormat:=False).Select

                    Dim s16 As String
                    s16 = ThisAddIn.Application.Selection.Address
                    s16 = REMOVEALPHA(s16)

                    ThisAddIn.Application.ActiveSheet.Columns((s16) & ":" & (s16) & "").Delete
                    ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception

                End Try
            End If

            'to add auto filter
            Try
                ThisAddIn.Application.Range("A1").Select()
                ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception

            End Try

            Try
                ' The fallback file written when a reply could not be loaded directly is removed
                ' once the data sheet is built. If it is missing or cannot be deleted, nothing
                ' happens.
                If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") = True Then
                    System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try

        End If

        ' This runs after whichever branch was taken, with any error ignored.
        Try
            ThisAddIn.Application.Range("A1").Select()
            ThisAddIn.Application.Selection.AutoFilter()
        Catch ex As Exception

        End Try


    End Sub
End Class
