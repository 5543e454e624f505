' Exports the vouchers of each ledger checked in Chk_SelectLedger from an accounting server, keeps
' the payment-type vouchers in the DGV_LedVch_Summary grid, and then builds a formatted, sorted
' Excel worksheet from that grid. For each ledger, the name is escaped into an XML request held in
' RequestXML and Response_TallyRequest is called for the reply. The reply is patched as text,
' loaded into an XmlDocument and split into parallel lists whose matching indexes become grid
' rows. The grid collects rows from all ledgers and is the only source for the sheet, which is
' filled by a tab-separated clipboard paste. Shared fields such as Ledger, Validation and
' SheetFileName are written here, and a temporary test_Db.XML under pfFolderPath may serve as a
' parse fallback and is deleted near the end.
Imports System
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Math
Imports System.IO
Imports System.Xml
Imports System.Windows.Forms
Imports System.Reflection

Imports System.Runtime.InteropServices
Imports System.Xml.XPath
Imports Microsoft.Office.Tools
Imports System.Text.RegularExpressions


Partial Public Class Frm_LedgerScrutiny_3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the whole export for all checked ledgers in one pass and returns nothing; the result is
    ''' a new worksheet, named through ListOfSheetNames and left active.
    ''' </summary>
    Private Sub CashLedgerWithReceiptNature4LedgerOptions()
        ' Alerts are off so that the worksheet deletions later in the method do not stop for a
        ' confirmation prompt.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        ' The grid is unbound before clearing, because a WinForms grid with a DataSource throws
        ' when its Rows collection is cleared directly.
        DGV_LedVch_Summary.DataSource = Nothing
        DGV_LedVch_Summary.Rows.Clear()

        STartProgressBar()

        Dim strExportedData As String = Nothing
        ' RequestXML is cleared here and filled for each ledger just before Response_TallyRequest
        ' is called.
        RequestXML = Nothing

        ' Ledger is a field, not a local, so the escaped and later decoded value it holds is what
        ' the rest of this iteration sees; each checked item's text is the ledger name sent to the
        ' server.
        For Each a1 As Object In Chk_SelectLedger.CheckedItems
            Ledger = a1.ToString

            ' The name goes into the request envelope as raw text. Each check below runs in turn,
            ' so every listed character found is escaped; "&" and "<" become "&amp;" and "&lt;".
            ' Double quotes are removed rather than escaped, and each listed accented letter is
            ' sent as its numeric character reference.
            If Ledger.Contains("&") Or Ledger.Contains("<") Then
                Try
                    ' "&" is escaped before "<" so the "&" introduced by "&lt;" is not escaped a
                    ' second time; for example "A&B<C" becomes "A&amp;B&lt;C", not
                    ' "A&amp;B&amp;lt;C".
                    Ledger = Ledger.Replace("&", "&amp;").Replace("<", "&lt;")
                Catch ex As Exception
                End Try
            End If
            If Ledger.Contains("""") Then
                Try
                    ' A name written as X"Y is therefore requested as XY.
                    Ledger = Ledger.Replace("""", "")
                Catch ex As Exception
                End Try
            End If
            If Ledger.Contains("Â") Then
                Try
                    ' For example "Âme" becomes "&#194;me"; this reference text is what the branch
                    ' after the reply is read checks for, to decide which letter to put back.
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
                    ' Lowercase letters follow the same pattern with their own references; for
                    ' instance "â" becomes "&#226;".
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

                ' The request asks for the Ledger Vouchers report of this one ledger in XML, and
                ' its TDL part sets the report's from and to dates from the two date pickers. Day,
                ' Month and Year are joined without zero padding, so day 5 of month 4 gives "5/4/"
                ' followed by the four-digit year.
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

                strExportedData = Nothing
                ' Response_TallyRequest is called only after RequestXML holds this ledger's
                ' envelope; any exception it raises goes to the Catch further down, which shows a
                ' message and skips the ledger.
                strExportedData = Response_TallyRequest()

                ' The reply may carry the accented letter as "?" or as the Unicode replacement
                ' character. Only the first branch whose reference is found in Ledger runs, so if
                ' the name held two different listed letters, every "?" and replacement character
                ' in the whole reply becomes the first one in this order, including ones outside
                ' the name.
                If Ledger.Contains("&#194;") Then
                    Try
                        strExportedData = strExportedData.Replace("?", "Â")
                    Catch ex As Exception
                    End Try

                    Try
                        strExportedData = strExportedData.Replace("�", "Â")
                    Catch ex As Exception
                    End Try

                ElseIf Ledger.Contains("&#264;") Then
                    Try
                        strExportedData = strExportedData.Replace("?", "Ĉ")
                    Catch ex As Exception
                    End Try

                    Try
                        strExportedData = strExportedData.Replace("�", "Ĉ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#202;") Then
                    Try
                        strExportedData = strExportedData.Replace("?", "Ê")
                    Catch ex As Exception
                    End Try

                    Try
                        strExportedData = strExportedData.Replace("�", "Ê")
                    Catch ex As Exception
                    End Try

                ElseIf Ledger.Contains("&#284;") Then
                    Try
                        strExportedData = strExportedData.Replace("?", "Ĝ")
                    Catch ex As Exception
                    End Try

                    Try
                        strExportedData = strExportedData.Replace("�", "Ĝ")
                    Catch ex As Exception
                    End Try

                ElseIf Ledger.Contains("&#292;") Then
                    Try
                        strExportedData = strExportedData.Replace("?", "Ĥ")
                    Catch ex As Exception
                    End Try

                    Try
                        strExportedData = strExportedData.Replace("�", "Ĥ")
                    Catch ex As Exception
                    End Try

                ElseIf Ledger.Contains("&#206;") Then
                    Try
                        strExportedData = strExportedData.Replace("?", "Î")
                    Catch ex As Exception
                    End Try

                    Try
                        strExportedData = strExportedData.Replace("�", "Î")
                    Catch ex As Exception
                    End Try

                ElseIf Ledger.Contains("&#308;") Then
                    Try
                        strExportedData = strExportedData.Replace("?", "Ĵ")
                    Catch ex As Exception
                    End Try

                    Try
                        strExportedData = strExportedData.Replace("�", "Ĵ")
                    Catch ex As Exception
                    End Try

                ElseIf Ledger.Contains("&#212;") Then
                    Try
                        strExportedData = strExportedData.Replace("?", "Ô")
                    Catch ex As Exception
                    End Try

                    Try
                        strExportedData = strExportedData.Replace("�", "Ô")
                    Catch ex As Exception
                    End Try

                ElseIf Ledger.Contains("&#348;") Then
                    Try
                        strExportedData = strExportedData.Replace("?", "Ŝ")
                    Catch ex As Exception
                    End Try

                    Try
                        strExportedData = strExportedData.Replace("�", "Ŝ")
                    Catch ex As Exception
                    End Try

                ElseIf Ledger.Contains("&#219;") Then
                    Try
                        strExportedData = strExportedData.Replace("?", "Û")
                    Catch ex As Exception
                    End Try

                    Try
                        strExportedData = strExportedData.Replace("�", "Û")
                    Catch ex As Exception
                    End Try

                ElseIf Ledger.Contains("&#372;") Then
                    Try
                        strExportedData = strExportedData.Replace("?", "Ŵ")
                    Catch ex As Exception
                    End Try

                    Try
                        strExportedData = strExportedData.Replace("�", "Ŵ")
                    Catch ex As Exception
                    End Try

                ElseIf Ledger.Contains("&#374;") Then
                    Try
                        strExportedData = strExportedData.Replace("?", "Ŷ")
                    Catch ex As Exception
                    End Try

                    Try
                        strExportedData = strExportedData.Replace("�", "Ŷ")
                    Catch ex As Exception
                    End Try

                ElseIf Ledger.Contains("&#7824;") Then
                    Try
                        strExportedData = strExportedData.Replace("?", "Ẑ")
                    Catch ex As Exception
                    End Try

                    Try
                        strExportedData = strExportedData.Replace("�", "Ẑ")
                    Catch ex As Exception
                    End Try

                ElseIf Ledger.Contains("&#226;") Then
                    Try
                        strExportedData = strExportedData.Replace("?", "â")
                    Catch ex As Exception
                    End Try

                    Try
                        strExportedData = strExportedData.Replace("�", "â")
                    Catch ex As Exception
                    End Try

                ElseIf Ledger.Contains("&#265;") Then
                    Try
                        strExportedData = strExportedData.Replace("?", "ĉ")
                    Catch ex As Exception
                    End Try

                    Try
                        strExportedData = strExportedData.Replace("�", "ĉ")
                    Catch ex As Exception
                    End Try

                ElseIf Ledger.Contains("&#234;") Then
                    Try
                        strExportedData = strExportedData.Replace("?", "ê")
                    Catch ex As Exception
                    End Try

                    Try
                        strExportedData = strExportedData.Replace("�", "ê")
                    Catch ex As Exception
                    End Try

                ElseIf Ledger.Contains("&#285;") Then
                    Try
                        strExportedData = strExportedData.Replace("?", "ĝ")
                    Catch ex As Exception
                    End Try

                    Try
                        strExportedData = strExportedData.Replace("�", "ĝ")
                    Catch ex As Exception
                    End Try

                ElseIf Ledger.Contains("&#293;") Then
                    Try
                        strExportedData = strExportedData.Replace("?", "ĥ")
                    Catch ex As Exception
                    End Try

                    Try
                        strExportedData = strExportedData.Replace("�", "ĥ")
                    Catch ex As Exception
                    End Try

                ElseIf Ledger.Contains("&#238;") Then
                    Try
                        strExportedData = strExportedData.Replace("?", "î")
                    Catch ex As Exception
                    End Try

                    Try
                        strExportedData = strExportedData.Replace("�", "î")
                    Catch ex As Exception
                    End Try

                ElseIf Ledger.Contains("&#309;") Then
                    Try
                        strExportedData = strExportedData.Replace("?", "ĵ")
                    Catch ex As Exception
                    End Try

                    Try
                        strExportedData = strExportedData.Replace("�", "ĵ")
                    Catch ex As Exception
                    End Try

                ElseIf Ledger.Contains("&#244;") Then
                    Try
                        strExportedData = strExportedData.Replace("?", "ô")
                    Catch ex As Exception
                    End Try

                    Try
                        strExportedData = strExportedData.Replace("�", "ô")
                    Catch ex As Exception
                    End Try

                ElseIf Ledger.Contains("&#349;") Then
                    Try
                        strExportedData = strExportedData.Replace("?", "ŝ")
                    Catch ex As Exception
                    End Try

                    Try
                        strExportedData = strExportedData.Replace("�", "ŝ")
                    Catch ex As Exception
                    End Try

                ElseIf Ledger.Contains("&#251;") Then
                    Try
                        strExportedData = strExportedData.Replace("?", "û")
                    Catch ex As Exception
                    End Try

                    Try
                        strExportedData = strExportedData.Replace("�", "û")
                    Catch ex As Exception
                    End Try

                ElseIf Ledger.Contains("&#373;") Then
                    Try
                        strExportedData = strExportedData.Replace("?", "ŵ")
                    Catch ex As Exception
                    End Try

                    Try
                        strExportedData = strExportedData.Replace("�", "ŵ")
                    Catch ex As Exception
                    End Try

                ElseIf Ledger.Contains("&#375;") Then
                    Try
                        strExportedData = strExportedData.Replace("?", "ŷ")
                    Catch ex As Exception
                    End Try

                    Try
                        strExportedData = strExportedData.Replace("�", "ŷ")
                    Catch ex As Exception
                    End Try

                ElseIf Ledger.Contains("&#7825;") Then
                    Try
                        strExportedData = strExportedData.Replace("?", "ẑ")
                    Catch ex As Exception
                    End Try

                    Try
                        strExportedData = strExportedData.Replace("�", "ẑ")
                    Catch ex As Exception
                    End Try

                Else
                    ' With no listed letter in the name, every "?" is deleted from the reply, so a
                    ' literal question mark in any field is removed as well.
                    strExportedData = strExportedData.Replace("?", "")
                End If

                ' An empty envelope means the server returned no vouchers for this ledger and
                ' period; Validation is set to "Yes" and the rest of this iteration, including the
                ' sheet work and the parsing, is skipped.
                If strExportedData.Contains("<ENVELOPE></ENVELOPE>") Then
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
                ' After this message, the loop moves on to the next ledger.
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

            Dim strMain As String = Nothing
            strMain = RTxt_XML.Text

            strMain = strExportedData

            ' The raw reply is also placed on the clipboard when it is not empty; the clipboard is
            ' cleared again a few steps later.
            If Not String.IsNullOrEmpty(strMain) Then Clipboard.SetText(strMain)

            ' Worksheets.Add with the active sheet as its After argument inserts a sheet to the
            ' right of it and makes the new sheet active; that sheet is the one deleted below, so
            ' the workbook ends this step as it began.
            Dim sheetName As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name),,)

            Try
                Try
                    ' CR and LF become spaces so the reply is a single line; the fixed search
                    ' texts below, which include a run of six spaces, depend on the former line
                    ' breaks having turned into spaces.
                    strMain = strMain.Replace(vbCr, " ")
                Catch ex As Exception
                End Try

                Try
                    strMain = strMain.Replace(vbLf, " ")
                Catch ex As Exception
                End Try

                If strMain.Contains("<DSPVCHDATE></DSPVCHDATE>") Then
                    ' Empty date elements are dropped so they add no entry to the date list, whose
                    ' count sets how many rows are read later.
                    strMain = strMain.Replace("<DSPVCHDATE></DSPVCHDATE>", "")
                End If

                If strMain.Contains("</DSPVCHCRAMT>") Then
                    ' An empty narration element is put after every credit amount, and the next
                    ' step removes it again where a real narration element already follows, so
                    ' each credit amount ends up followed by one narration element either way.
                    strMain = strMain.Replace("</DSPVCHCRAMT>", "</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>")
                End If

                If strMain.Contains("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>") Then
                    strMain = strMain.Replace("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>", "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>")
                End If
            Catch ex As Exception
            End Try

            Dim strFullXML As String = strMain

            strExportedData = strFullXML

            Try
                ' Every double quote in the reply text is removed and leading and trailing white
                ' space is trimmed before parsing.
                strExportedData = strExportedData.Replace("""", "").Trim
            Catch ex As Exception
            End Try

            Try
                Clipboard.Clear()
            Catch ex As Exception
            End Try

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' With alerts off, this deletes the sheet added above without a prompt.
                Globals.ThisAddIn.Application.ActiveSheet.Delete()
            Catch ex As Exception
            End Try

            EndProgressBar()

            ' Ledger is still in escaped form at this point, so a name containing "&" shows as
            ' "&amp;" in the progress message.
            WINCER_PF.processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")

            ' In Visual Basic, comparing a string to Nothing with = is also true for an empty
            ' string, so an empty reply skips the regex cleanup too.
            If strExportedData = Nothing Then
                EndProgressBar()
            Else
                Try
                    Dim anything1117 = strExportedData
                    ' Encoded CR/LF references and &quot; are removed so they do not end up in
                    ' cell text.
                    Dim re1117 = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    Dim newString1117 = re1117.Replace(anything1117, "")
                    strExportedData = newString1117
                Catch ex As Exception
                End Try
            End If

            Try
                ' Character code 5 is a control character that XML 1.0 does not allow, so it is
                ' turned into a space before the text is loaded.
                strExportedData = strExportedData.Replace(Chr(5), " ")
            Catch ex As Exception
            End Try

            Try
                Dim objXml As New XmlDocument

                Try
                    ' The reply is parsed from memory first. If that throws, GetNewXMLFile is
                    ' given the same text and the document is loaded from test_Db.XML under
                    ' pfFolderPath instead. A failure there falls to the outer Catch and ends this
                    ' ledger's parsing.
                    objXml.Load((New System.IO.StringReader(strExportedData)))
                Catch ex As Exception
                    GetNewXMLFile(strExportedData)
                    objXml.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try

                Try
                    strExportedData = strExportedData.Replace("&amp;", "&")
                Catch ex As Exception
                End Try

                ' The absolute path matches the document element only when it is named ENVELOPE,
                ' so this list has one node or none and the loop below runs at most once per
                ' reply.
                Dim oRowList As XmlNodeList = objXml.DocumentElement.SelectNodes("/ENVELOPE")

                ' Six parallel lists are filled from the same reply, and index i in each is read
                ' as one voucher. A list that gets more or fewer entries than the date list shifts
                ' or drops cells in the grid. The lists are created anew for each ledger.
                Dim DateList As String = Nothing
                Dim DateArr As New ArrayList
                Dim AccountList As String = Nothing
                Dim AccountArr As New ArrayList
                Dim TypeList As String = Nothing
                Dim TypeArr As New ArrayList
                Dim VchNoList As String = Nothing
                Dim VchNoArr As New ArrayList
                Dim AmountList As String = Nothing
                Dim AmountArr1 As New ArrayList
                Dim RcptList As String = Nothing
                Dim RcptArr1 As New ArrayList

                For Each oRow As XmlNode In oRowList
                    Dim Count As Integer = 0

                    Dim s30 As XmlNodeList
                    ' Relative paths select only the direct children of ENVELOPE, in document
                    ' order.
                    s30 = oRow.SelectNodes("DSPVCHDATE")

                    For Each dateNode As XmlNode In s30
                        Try
                            DateList = dateNode.InnerText
                            ' The date text is wrapped as CDate('...'), and the wrapper travels
                            ' through the grid and the paste until it is stripped from column A of
                            ' the sheet; for example "x" is stored as "CDate('x')".
                            DateList = "CDate('" & DateList & "')"
                            DateArr.Add(DateList)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim s31 As XmlNodeList
                    s31 = oRow.SelectNodes("DSPVCHLEDACCOUNT")
                    For Each accountNode As XmlNode In s31
                        Try
                            AccountList = accountNode.InnerText
                            AccountArr.Add(AccountList)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim s32 As XmlNodeList
                    s32 = oRow.SelectNodes("DSPVCHTYPE")

                    For Each typeNode As XmlNode In s32
                        Try
                            If typeNode.InnerText <> "" Then
                                TypeList = typeNode.InnerText
                            Else
                                ' An empty type becomes "-" so the entry still takes its slot in
                                ' the list and later indexes stay aligned.
                                TypeList = "-"
                            End If

                            TypeArr.Add(TypeList)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim s33 As XmlNodeList
                    s33 = oRow.SelectNodes("DSPEXPLVCHNUMBER")

                    For Each vchNoNode As XmlNode In s33
                        Try
                            If vchNoNode.InnerText <> "" Then
                                VchNoList = vchNoNode.InnerText
                                ' The voucher number text loses its first six characters and,
                                ' after trimming, its last one. For example "abcdef 123x" becomes
                                ' " 123x", then "123x", then "123". Text shorter than six
                                ' characters throws inside the Try, and "-" is added for that
                                ' node instead.
                                VchNoList = VchNoList.Remove(0, 6)
                                VchNoList = VchNoList.Trim
                                VchNoList = VchNoList.Remove(VchNoList.Length - 1)
                            Else
                                VchNoList = "-"
                            End If

                            VchNoArr.Add(VchNoList)
                        Catch ex As Exception
                            ' A voucher number that cannot be cut down still adds "-", which keeps
                            ' this list the same length as the number of voucher-number nodes.
                            VchNoArr.Add("-")
                        End Try
                    Next

                    Dim s34 As XmlNodeList
                    s34 = oRow.SelectNodes("DSPVCHDRAMT")
                    For Each drAmountNode As XmlNode In s34
                        Try
                            AmountList = drAmountNode.InnerText
                            ' Every hyphen is removed, so a debit of "-1500.00" is stored as
                            ' "1500.00"; credit amounts below keep their text unchanged.
                            AmountList = AmountList.Replace("-", "")

                            AmountArr1.Add(AmountList)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim s35 As XmlNodeList
                    s35 = oRow.SelectNodes("DSPVCHCRAMT")
                    For Each crAmountNode As XmlNode In s35
                        Try
                            RcptList = crAmountNode.InnerText
                            RcptArr1.Add(RcptList)
                        Catch ex As Exception
                        End Try
                    Next

                    ' The date count drives the loop, and every list is read with the same i.
                    ' Reading TypeArr(i) past its end throws, which lands in the outer Catch and
                    ' stops this ledger's remaining rows. Each cell write has its own Try, so a
                    ' short list leaves just that cell empty.
                    For i As Integer = 0 To s30.Count - 1
                        ' Only vouchers whose type text is exactly "Pymt" reach the grid; the
                        ' comparison is case-sensitive and "-" placeholders never match.
                        If TypeArr(i).ToString = "Pymt" Then

                            ' Cells are filled by position: 0 date, 1 ledger, 2 account, 3 type, 4
                            ' voucher number, 5 debit, 6 credit; the sheet steps below refer to
                            ' these as columns A to G.
                            DGV_LedVch_Summary.Rows.Add()

                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(0).Value = DateArr(i)
                            Catch ex As Exception
                            End Try

                            Try
                                ' Character references such as "&amp;" and "&#194;" are turned back for display.
                                Ledger = System.Net.WebUtility.HtmlDecode(Ledger)
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(1).Value = Ledger
                            Catch ex As Exception
                            End Try

                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(2).Value = AccountArr(i)
                            Catch ex As Exception
                            End Try

                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(3).Value = TypeArr(i)
                            Catch ex As Exception
                            End Try

                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(4).Value = VchNoArr(i)
                            Catch ex As Exception
                            End Try

                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(5).Value = AmountArr1(i)
                            Catch ex As Exception
                            End Try

                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(6).Value = RcptArr1(i)
                            Catch ex As Exception
                            End Try

                        End If
                    Next
                Next
            Catch ex As Exception
                ' A parse failure ends the progress bar and keeps whatever rows this ledger added
                ' before it, and the loop then moves on to the next ledger.
                EndProgressBar()
            End Try
        Next

        GFName = "CashLedger4RcptNature"

        ' With no rows from any ledger, a sheet saying "No Records Found" is added and the method
        ' returns here, so none of the formatting, sorting or cleanup below runs.
        If DGV_LedVch_Summary.RowCount = 0 Then
            Try
                Dim sheetName As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name),,)

                Dim sheetName_1 As String = "CashLedger4RcptNature"
                Try
                    ' ListOfSheetNames supplies the name given to the new sheet; if it or the
                    ' rename throws, the sheet keeps its default name.
                    SheetFileName = ListOfSheetNames(sheetName_1)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
                Catch ex As Exception
                End Try

                ' A1:XFD1048576 covers every cell of a worksheet in the current file format, so
                ' the whole new sheet is cleared before the message is written.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                Globals.ThisAddIn.Application.Selection.ClearContents()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "No Records Found"
                Globals.ThisAddIn.Application.Selection.Font.Bold = True
                Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Catch ex As Exception
            End Try

            Exit Sub
        Else
            ' With rows present and Validation now "No", the check after FreezeHeaderRow takes its
            ' Else branch, which does the full formatting.
            Validation = "No"

            Dim sheetName As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name),,)

            Dim sheetName_1 As String = GFName
            Try
                SheetFileName = ListOfSheetNames(sheetName_1)
                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
            Catch ex As Exception
            End Try

            Try
                Delimiters()
            Catch ex As Exception
            End Try

            Dim j1 As Integer = 0

            ' Row 1 receives each grid column's header text, one column per cell starting at A.
            For j1 = 0 To DGV_LedVch_Summary.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, j1 + 1) = DGV_LedVch_Summary.Columns(j1).HeaderText.ToString()
            Next

            Dim CopyRange As Object
            Dim destCell As Object
            CopyRange = Globals.ThisAddIn.Application.ActiveSheet
            ' Missing.Value stands for an omitted argument, so Range("A1", destCell) is just A1
            ' and the bold applies to the whole first row.
            destCell = Missing.Value
            CopyRange.Range("A1", destCell).EntireRow.Font.Bold = True

            'Copy data from Data GridView to Excel sheet
            DGV_LedVch_Summary.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText

            ' All cells are selected because GetClipboardContent returns only the selected cells;
            ' with header text disabled, the text is rows of tab-separated values divided by line
            ' breaks.
            DGV_LedVch_Summary.SelectAll()

            Dim result As String = DirectCast(DGV_LedVch_Summary.GetClipboardContent().GetData(DataFormats.UnicodeText), String)

            Clipboard.SetText(result, TextDataFormat.UnicodeText)

            ' The paste target starts at A2, under the headers; with 7 columns and 120 rows, and
            ' ConvertToLetter giving "G" for 7, the range is "A2:G121".
            CopyRange.Range("A2:" & ConvertToLetter(DGV_LedVch_Summary.ColumnCount) & DGV_LedVch_Summary.RowCount + 1, destCell).Select()
            ' Worksheet.Paste without a destination pastes the clipboard text at the current
            ' selection, and Excel splits the tabs into columns.
            CopyRange.Paste()

            Clipboard.Clear()

            CopyRange = Nothing
            releaseObject1(destCell)

            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            ' Row 2 is selected before freezing so that row 1 stays in view while the data
            ' scrolls.
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            ' Row 1 is centered and made bold here; its horizontal alignment is set to left again
            ' in the formatting block further down.
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).entirerow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            ' Every used column wider than 80 is capped at 80 and set to wrap its text.
            For k As Integer = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, k + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, k + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, k + 1).select()
            Next
        End If

        ' FreezeHeaderRow runs only when the grid has rows, since the empty case returned earlier.
        FreezeHeaderRow()

        If DGV_LedVch_Summary.RowCount = 0 Or Validation = "Yes" Then
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
                Globals.ThisAddIn.Application.Selection.Replace("CDate('", "", XlLookAt.xlPart, XlSearchOrder.xlByRows, False, False, False)
                Globals.ThisAddIn.Application.Selection.Replace("')", "", XlLookAt.xlPart, XlSearchOrder.xlByRows, False, False, False)
            Catch ex As Exception
            End Try
        Else
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
            ' Removing "CDate('" and "')" leaves just the date text in column A; for example
            ' "CDate('x')" becomes "x".
            Globals.ThisAddIn.Application.Selection.Replace("CDate('", "", XlLookAt.xlPart, XlSearchOrder.xlByRows, False, False, False)
            Globals.ThisAddIn.Application.Selection.Replace("')", "", XlLookAt.xlPart, XlSearchOrder.xlByRows, False, False, False)

            Try
                ' HormoniseColName runs next, and any failure in it is ignored.
                HormoniseColName()
            Catch ex As Exception
            End Try

            Try
                ' This targets a sheet named exactly "Sheet1"; where none exists the lookup throws
                ' and the filter step is skipped.
                Globals.ThisAddIn.Application.Worksheets("Sheet1").Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception
            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                ' Alignment is set by column: A right, B and C left, D to F right, G left,
                ' following the layout fixed by the grid cell positions.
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
                ' F and G hold the debit and credit amounts and get the Comma number style.
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception
            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try

            Try
                ' Rows with a blank type in column D are deleted; when there are none,
                ' SpecialCells throws and the Catch skips the step.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("D").SpecialCells(XlCellType.xlCellTypeBlanks).EntireRow.Delete()
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception
            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                LedgerName1 = "CashLedger4RcptNature"
                ' The sort looks up the sheet by this fixed name; if ListOfSheetNames gave the
                ' sheet another name, the lookup throws and the sort is skipped.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Clear()

                With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort
                    ' Rows are ordered by date, then type, then voucher number, all ascending, and
                    ' Header = xlYes keeps row 1 in place.
                    .SortFields.Add(key:=Globals.ThisAddIn.Application.Range("A2:A1048576"), SortOn:=XlSortOn.xlSortOnValues, _
                        Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                    .SortFields.Add(key:=Globals.ThisAddIn.Application.Range("D2:D1048576"), SortOn:=XlSortOn.xlSortOnValues, _
                        Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                    .SortFields.Add(key:=Globals.ThisAddIn.Application.Range("E2:E1048576"), SortOn:=XlSortOn.xlSortOnValues, _
                        Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)

                    .SetRange(Globals.ThisAddIn.Application.Range("A1:XFD1048576"))
                    .Header = XlYesNoGuess.xlYes
                    .MatchCase = False
                    .Orientation = XlSortOrientation.xlSortColumns
                    .SortMethod = XlSortMethod.xlPinYin
                    .Apply()
                End With

            Catch ex As Exception
            End Try
        End If

        Try
            ' The fallback file from the parse step is removed if it is present, whether or not it
            ' was used in this run.
            If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") = True Then
                System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
            End If
        Catch ex As Exception
        End Try

        ' rCount1 counts the used rows including the header, so rows 2 to rCount1 are the data
        ' rows.
        Dim rCount1 As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count

        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' Selection.AutoFilter switches the filter arrows for the region around A1 on or off.
            Globals.ThisAddIn.Application.Selection.AutoFilter()
            Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & rCount1 & "").Select()
            ' Field 6 is column F, the debit amount, and Criteria1 "=" shows only rows where it is
            ' blank. The rows selected above are then deleted, and on a filtered sheet Excel
            ' deletes only the visible rows, so payment rows without a debit are removed. With
            ' rCount1 = 121 the range is "$A$1:$G$121".
            Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$G$" & rCount1 & "").AutoFilter(Field:=6, Criteria1:="=")
            Globals.ThisAddIn.Application.Selection.Delete(XlDirection.xlUp)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' ShowAllData brings back the rows that were hidden by the filter and survived the
            ' deletion.
            Globals.ThisAddIn.Application.ActiveSheet.ShowAllData
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' Column G, the credit amount, is dropped, and the remaining amount column F is
            ' retitled "Amount".
            Globals.ThisAddIn.Application.ActiveSheet.Columns("G:G").Delete
            Globals.ThisAddIn.Application.ActiveSheet.Range("F1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Amount"
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        Catch ex As Exception
        End Try

    End Sub
End Class
