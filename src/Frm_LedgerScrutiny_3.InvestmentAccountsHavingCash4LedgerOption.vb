' Fetches the voucher lines of each ledger in Ary_InvestmentHavingCash4Ledgers from an XML export
' service, keeps the lines whose other account is CASH, and writes them to a new worksheet in the
' active Excel workbook. For each ledger, the name is escaped for XML and put into a "Ledger
' Vouchers" export request in the shared RequestXML field, together with the date range from the
' two date pickers. The reply from Response_TallyRequest is then repaired, cleaned and parsed into
' parallel lists. Matching lines pile up as rows in DGV_LedVch_Summary across all ledgers, so the
' grid is the only store that outlives the loop. After the loop, the grid goes through the
' clipboard onto a new sheet, which is then formatted, filtered and sorted, while the shared
' fields Ledger, Validation and SheetFileName are overwritten along the way.
Imports System.Drawing
Imports WINCER_PF
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Net.Http
Imports Newtonsoft.Json
Imports System.Management
Imports System.Reflection
Imports System.IO
Imports System.Drawing.Text
Imports System.Data.SqlClient
Imports Excel = Microsoft.Office.Interop.Excel
Imports Word = Microsoft.Office.Interop.Word
Imports System.Xml
Imports System.Collections
Imports System.Data.OleDb
Imports WinRAR_WINCER_Classes
Imports MySql.Data.MySqlClient
Imports System.Text.RegularExpressions
Imports DOS
Imports WINCER_EXC

Partial Public Class Frm_LedgerScrutiny_3
    ''' <summary>
    ''' Runs start to finish on the form's thread and uses the Windows clipboard twice: once for
    ''' each raw reply and once for the final grid copy. It needs an active workbook with an active
    ''' sheet, because every new sheet is placed after whichever sheet is active at that moment.
    ''' </summary>
    Private Sub InvestmentAccountsHavingCash4LedgerOption()
        ' Screen updating and alerts are switched off for the run, and alerts stay off so the
        ' sheet deletion below goes through without Excel's confirmation prompt.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' The data source is detached before Rows.Clear, since clearing the rows of a data-bound
        ' grid throws; rows are then added by hand, one per matching voucher line.
        DGV_LedVch_Summary.DataSource = Nothing
        DGV_LedVch_Summary.Rows.Clear()
        STartProgressBar()
        ' ResXML1 holds the reply for the current ledger and is rewritten in place at each
        ' cleaning step, while RequestXML is the shared field the request text is built into.
        Dim ResXML1 As String = Nothing
        RequestXML = Nothing
        ' Each ledger is handled on its own, and a failure in its request or parse stage moves on
        ' to the next ledger, keeping the rows already in the grid.
        For Each LedgerItem As Object In Ary_InvestmentHavingCash4Ledgers

            ' Ledger is a shared field, so code further down reads the escaped name until it is
            ' decoded at the point a grid row is written.
            Ledger = LedgerItem.ToString

            ' Each check below runs in turn, so every listed character found is rewritten.
            If Ledger.Contains("&") = True Then
                Try
                    ' The ampersand is escaped before any numeric reference is added, so the & at
                    ' the start of &#194; and the others is not turned into &amp;#194;.
                    Ledger = Ledger.Replace("&", "&amp;")
                Catch ex As Exception

                End Try

            End If
            If Ledger.Contains(Chr(34)) = True Then
                Try
                    ' Double quotes are dropped from the name rather than escaped.
                    Ledger = Ledger.Replace(Chr(34), "")
                Catch ex As Exception

                End Try

            End If
            If Ledger.Contains("Â") Then
                Try
                    ' Accented letters are sent as numeric character references. For example, Â is
                    ' U+00C2, which is 194, giving &#194;.
                    Ledger = Ledger.Replace("Â", "&#194;")
                Catch ex As Exception

                End Try

            End If
            If Ledger.Contains("Ĉ") Then
                Try
                    ' Ĉ is U+0108, which is 264, so letters from the Latin Extended-A block get
                    ' references above 255.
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
                    ' Ẑ is U+1E90, which is 7824, giving the only four-digit references in this
                    ' list along with its lower-case form.
                    Ledger = Ledger.Replace("Ẑ", "&#7824;")
                Catch ex As Exception

                End Try




            End If
            If Ledger.Contains("â") Then
                Try
                    ' Lower-case letters follow the same scheme, for example â is U+00E2, which is
                    ' 226.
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
                ' The request asks for the "Ledger Vouchers" report as XML for the single ledger
                ' in LEDGERNAME, and the TDL block modifies that report by setting ExplodeVNum to
                ' Yes, ExplodeFlag and ExplodeNarrFlag to No, and SVFROMDATE and SVTODATE from
                ' Dtp_StartDate_Ext and Dtp_EndDate_Ext. Dates are written as day/month/year with
                ' no zero padding, so day 5 of month 4 begins "5/4/". The escaped Ledger goes in
                ' as element text, which is why & and the accented letters were rewritten above.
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
              "<ADD> SET:ExplodeVNum :" & """Yes""" & "</ADD>" &
              "<ADD> SET: ExplodeFlag :" & """No""" & "</ADD>" &
              "<ADD> SET: SVFROMDATE :" & """" & Dtp_StartDate_Ext.Value.Day & "/" & Dtp_StartDate_Ext.Value.Month & "/" & Dtp_StartDate_Ext.Value.Year & """" & "</ADD>" &
              "<ADD> SET: SVTODATE :" & """" & Dtp_EndDate_Ext.Value.Day & "/" & Dtp_EndDate_Ext.Value.Month & "/" & Dtp_EndDate_Ext.Value.Year & """" & "</ADD>" &
              "<ADD> SET:ExplodeNarrFlag :" & """No""" & "</ADD>" &
              "</REPORT>" &
              "</TDLMESSAGE>" &
              "</TDL>" &
              "</DESC>" &
              "</BODY>" &
              "</ENVELOPE>"

                ResXML1 = Nothing
                ' Any exception from this call lands in the catch further down, which reports no
                ' response and skips this ledger. A Nothing reply ends up there too, because the
                ' Contains test below throws on it.
                ResXML1 = Response_TallyRequest()

                ' Ledger now holds the escaped form, such as &#194;, so the test is on that form.
                ' Every '?' and U+FFFD in the whole response, not only in the name, is turned into
                ' the matching letter.
                If Ledger.Contains("&#194;") = True Then
                    ' Only one branch of this chain runs, chosen by the first reference matched in
                    ' the listed order, so for a name holding both &#194; and &#234; every
                    ' placeholder becomes Â.
                    Try
                        ResXML1 = ResXML1.Replace("?", "Â")
                    Catch ex As Exception

                    End Try
                    Try
                        ResXML1 = ResXML1.Replace("�", "Â")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#264;") = True Then
                    Try
                        ResXML1 = ResXML1.Replace("?", "Ĉ")
                    Catch ex As Exception

                    End Try
                    Try
                        ResXML1 = ResXML1.Replace("�", "Ĉ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#202;") = True Then
                    Try
                        ResXML1 = ResXML1.Replace("?", "Ê")
                    Catch ex As Exception

                    End Try
                    Try
                        ResXML1 = ResXML1.Replace("�", "Ê")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#284;") = True Then
                    Try
                        ResXML1 = ResXML1.Replace("?", "Ĝ")
                    Catch ex As Exception

                    End Try
                    Try
                        ResXML1 = ResXML1.Replace("�", "Ĝ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#292;") = True Then
                    Try
                        ResXML1 = ResXML1.Replace("?", "Ĥ")
                    Catch ex As Exception

                    End Try
                    Try
                        ResXML1 = ResXML1.Replace("�", "Ĥ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#206;") = True Then
                    Try
                        ResXML1 = ResXML1.Replace("?", "Î")
                    Catch ex As Exception

                    End Try
                    Try
                        ResXML1 = ResXML1.Replace("�", "Î")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#308;") = True Then
                    Try
                        ResXML1 = ResXML1.Replace("?", "Ĵ")
                    Catch ex As Exception

                    End Try
                    Try
                        ResXML1 = ResXML1.Replace("�", "Ĵ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#212;") = True Then
                    Try
                        ResXML1 = ResXML1.Replace("?", "Ô")
                    Catch ex As Exception

                    End Try
                    Try
                        ResXML1 = ResXML1.Replace("�", "Ô")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#348;") = True Then
                    Try
                        ResXML1 = ResXML1.Replace("?", "Ŝ")
                    Catch ex As Exception

                    End Try
                    Try
                        ResXML1 = ResXML1.Replace("�", "Ŝ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#219;") = True Then
                    Try
                        ResXML1 = ResXML1.Replace("?", "Û")
                    Catch ex As Exception

                    End Try
                    Try
                        ResXML1 = ResXML1.Replace("�", "Û")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#372;") = True Then
                    Try
                        ResXML1 = ResXML1.Replace("?", "Ŵ")
                    Catch ex As Exception

                    End Try
                    Try
                        ResXML1 = ResXML1.Replace("�", "Ŵ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#374;") = True Then
                    Try
                        ResXML1 = ResXML1.Replace("?", "Ŷ")
                    Catch ex As Exception

                    End Try
                    Try
                        ResXML1 = ResXML1.Replace("�", "Ŷ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#7824;") = True Then
                    Try
                        ResXML1 = ResXML1.Replace("?", "Ẑ")
                    Catch ex As Exception

                    End Try
                    Try
                        ResXML1 = ResXML1.Replace("�", "Ẑ")
                    Catch ex As Exception

                    End Try

                ElseIf Ledger.Contains("&#226;") = True Then
                    ' Lower-case references are tested only after all the upper-case ones, so an
                    ' upper-case letter anywhere in the name takes precedence.
                    Try
                        ResXML1 = ResXML1.Replace("?", "â")
                    Catch ex As Exception

                    End Try
                    Try
                        ResXML1 = ResXML1.Replace("�", "â")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#265;") = True Then
                    Try
                        ResXML1 = ResXML1.Replace("?", "ĉ")
                    Catch ex As Exception

                    End Try
                    Try
                        ResXML1 = ResXML1.Replace("�", "ĉ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#234;") = True Then
                    Try
                        ResXML1 = ResXML1.Replace("?", "ê")
                    Catch ex As Exception

                    End Try
                    Try
                        ResXML1 = ResXML1.Replace("�", "ê")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#285;") = True Then
                    Try
                        ResXML1 = ResXML1.Replace("?", "ĝ")
                    Catch ex As Exception

                    End Try
                    Try
                        ResXML1 = ResXML1.Replace("�", "ĝ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#293;") = True Then
                    Try
                        ResXML1 = ResXML1.Replace("?", "ĥ")
                    Catch ex As Exception

                    End Try
                    Try
                        ResXML1 = ResXML1.Replace("�", "ĥ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#238;") = True Then
                    Try
                        ResXML1 = ResXML1.Replace("?", "î")
                    Catch ex As Exception

                    End Try
                    Try
                        ResXML1 = ResXML1.Replace("�", "î")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#309;") = True Then
                    Try
                        ResXML1 = ResXML1.Replace("?", "ĵ")
                    Catch ex As Exception

                    End Try
                    Try
                        ResXML1 = ResXML1.Replace("�", "ĵ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#244;") = True Then
                    Try
                        ResXML1 = ResXML1.Replace("?", "ô")
                    Catch ex As Exception

                    End Try
                    Try
                        ResXML1 = ResXML1.Replace("�", "ô")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#349;") = True Then
                    Try
                        ResXML1 = ResXML1.Replace("?", "ŝ")
                    Catch ex As Exception

                    End Try
                    Try
                        ResXML1 = ResXML1.Replace("�", "ŝ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#251;") = True Then
                    Try
                        ResXML1 = ResXML1.Replace("?", "û")
                    Catch ex As Exception

                    End Try
                    Try
                        ResXML1 = ResXML1.Replace("�", "û")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#373;") = True Then
                    Try
                        ResXML1 = ResXML1.Replace("?", "ŵ")
                    Catch ex As Exception

                    End Try
                    Try
                        ResXML1 = ResXML1.Replace("�", "ŵ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#375;") = True Then
                    Try
                        ResXML1 = ResXML1.Replace("?", "ŷ")
                    Catch ex As Exception

                    End Try
                    Try
                        ResXML1 = ResXML1.Replace("�", "ŷ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#7825;") = True Then
                    Try
                        ResXML1 = ResXML1.Replace("?", "ẑ")
                    Catch ex As Exception

                    End Try
                    Try
                        ResXML1 = ResXML1.Replace("�", "ẑ")
                    Catch ex As Exception

                    End Try
                Else
                    ' With no listed accented letter in the name, each '?' is removed from the
                    ' reply, and U+FFFD is left as it is on this path.
                    ResXML1 = ResXML1.Replace("?", "")
                End If

                ' A reply that is only an empty envelope means the export returned nothing for
                ' this ledger. Validation is set to "Yes" and the rest of the loop body, including
                ' the parse, is skipped.
                If ResXML1.Contains("<ENVELOPE></ENVELOPE>") = True Then
                    Validation = "Yes"
                    Continue For
                Else
                    ' "No" marks that this ledger returned data; the value left by the last ledger
                    ' is reset after the loop whenever the grid has rows.
                    Validation = "No"
                End If

                Try
                    ' HttpReplace is called here and again right after this Try, and errors from
                    ' both calls are ignored.
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' Both progress bars, the form's and GlobalVariable1's, are ended around the
                ' message on this path.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                ' After the message the loop skips this ledger and goes on to the next one.
                MessageBox.Show("No response received from Tally", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                GlobalVariable1.EndProgressBar()
                Continue For
            End Try

            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            Dim XMLPaste1 As String = Nothing
            XMLPaste1 = RTxt_XML.Text
            XMLPaste1 = ResXML1
            ' The reply is put on the clipboard only when it is not empty, since Clipboard.SetText
            ' throws on an empty or Nothing string; the clipboard is cleared again a few steps
            ' below.
            If Not String.IsNullOrEmpty(XMLPaste1) Then Clipboard.SetText(XMLPaste1)

            ' Adding a sheet after the active sheet makes the new sheet active, and it is this
            ' sheet that the ActiveSheet.Delete further down removes.
            Dim objWorksheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))


            Try
                Try
                    ' Carriage returns and line feeds become spaces, so the reply is one line and
                    ' the tag patterns below are matched as exact strings on that form.
                    XMLPaste1 = XMLPaste1.Replace(vbCr, " ")
                Catch ex As Exception

                End Try
                Try
                    XMLPaste1 = XMLPaste1.Replace(vbLf, " ")
                Catch ex As Exception

                End Try

                ' Empty date elements are removed so they are not counted as DSPVCHDATE nodes,
                ' whose count sets how many rows the parse loop reads.
                If XMLPaste1.Contains("<DSPVCHDATE></DSPVCHDATE>") = True Then XMLPaste1 = XMLPaste1.Replace("<DSPVCHDATE></DSPVCHDATE>", "")
                ' An empty VCHLEDNARREXPLOSION element is placed after every DSPVCHCRAMT close
                ' tag, and the next line takes the empty one out again where a VCHLEDNARREXPLOSION
                ' element already follows.
                If XMLPaste1.Contains("</DSPVCHCRAMT>") = True Then XMLPaste1 = XMLPaste1.Replace("</DSPVCHCRAMT>", "</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>")
                ' This match needs exactly six spaces between the two tags, so it depends on the
                ' spacing left after the line breaks were turned into spaces above.
                If XMLPaste1.Contains("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>") = True Then XMLPaste1 = XMLPaste1.Replace("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>", "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>")


            Catch ex As Exception

            End Try

            ' Any cleaning step above that threw leaves the text as it stood before that step, so
            ' ResXML1 takes whatever was reached.
            ResXML1 = XMLPaste1

            Try
                ' Raw double quotes are stripped and the ends trimmed.
                ResXML1 = ResXML1.Replace(Chr(34), "").Trim
            Catch ex As Exception
            End Try

            Try
                ' The raw reply placed on the clipboard earlier is cleared before the grid copy
                ' uses the clipboard after the loop.
                Clipboard.Clear()
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' The sheet added above is still the active one, so this removes it.
                Globals.ThisAddIn.Application.ActiveSheet.Delete
            Catch ex As Exception

            End Try


            EndProgressBar()
            Processthread.Show("Extracting " & Ledger & " Transactions...Please wait...")

            ' In Visual Basic a string compared with = Nothing is also true when it is empty, so
            ' an empty reply skips the regex step.
            If ResXML1 = Nothing Then
                EndProgressBar()
            Else
                Try
                    Dim XMLOP1 As String = ResXML1
                    ' Encoded CR, LF and &quot; entities are removed before parsing, on top of the
                    ' raw quote characters already stripped.
                    Dim RegexObj As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    Dim ReplaceXML As String = RegexObj.Replace(XMLOP1, "")
                    ResXML1 = ReplaceXML
                Catch ex As Exception

                End Try
            End If
            Try
                ' Chr(5) is a control character that XML 1.0 does not allow in a document, so it
                ' is turned into a space before parsing.
                ResXML1 = ResXML1.Replace(Chr(5), " ")
            Catch ex As Exception

            End Try

            Try
                Dim xmldoc As New XmlDocument

                Try
                    ' The text is parsed from memory first. If that throws, GetNewXMLFile is given
                    ' the same text and the document is loaded from test_Db.XML under
                    ' pfFolderPath, the file deleted at the end of the formatting branch. If that
                    ' second load also throws, the outer catch skips the ledger.
                    xmldoc.Load(New StringReader(ResXML1))
                Catch ex As Exception
                    GetNewXMLFile(ResXML1)
                    xmldoc.Load(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try
                Try
                    ResXML1 = ResXML1.Replace("&amp:", "&")
                Catch ex As Exception

                End Try

                Dim xmlNodes As Xml.XmlNodeList
                ' The absolute path /ENVELOPE matches only the root element when it has that name,
                ' so the list holds at most one node and the loop below runs once or not at all.
                xmlNodes = xmldoc.DocumentElement.SelectNodes("/ENVELOPE")

                ' The six lists are created fresh for each ledger, filled in document order, and
                ' read together by position i below, so entry i of each list forms one grid row.
                Dim DSPDATE As String = Nothing
                Dim DSPDATEList As New ArrayList()

                Dim DSPPartyLedName As String = Nothing
                Dim DSPPartyLedNamelist As New ArrayList()

                Dim DSPType As String = Nothing
                Dim DSPTypelist As New ArrayList()

                Dim DSPREFNuMBER As String = Nothing
                Dim DSPREFNuMBERlist As New ArrayList()

                Dim DSPDEBITAMT As String = Nothing
                Dim DSPDEBITAMTlist As New ArrayList()

                Dim DSPCREDITAMT As String = Nothing
                Dim DSPCREDITAMTlist As New ArrayList()

                For Each xNode As XmlNode In xmlNodes


                    Dim i As Integer = Nothing

                    Dim XDSPDATE As XmlNodeList
                    ' A bare element name selects only direct children of ENVELOPE, so the reply
                    ' is read as a flat run of DSPVCH elements rather than nested per voucher.
                    XDSPDATE = xNode.SelectNodes("DSPVCHDATE")


                    For Each xRode As XmlNode In XDSPDATE
                        Try
                            DSPDATE = xRode.InnerText
                            ' Each date is wrapped as the text CDate('...'). The wrapper passes
                            ' through the grid and the paste and is removed from column A by the
                            ' Replace calls after the loop.
                            DSPDATE = "CDate('" & DSPDATE & "')"
                            DSPDATEList.Add(DSPDATE)
                        Catch ex As Exception

                        End Try

                    Next


                    Dim XDSPPartyLedName As XmlNodeList
                    XDSPPartyLedName = xNode.SelectNodes("DSPVCHLEDACCOUNT")


                    For Each xRode As XmlNode In XDSPPartyLedName
                        Try
                            DSPPartyLedName = xRode.InnerText
                            DSPPartyLedNamelist.Add(DSPPartyLedName)
                        Catch ex As Exception

                        End Try

                    Next

                    Dim XDSPType As XmlNodeList
                    XDSPType = xNode.SelectNodes("DSPVCHTYPE")


                    For Each xRode As XmlNode In XDSPType
                        Try

                            ' An empty voucher type is stored as "-", so such rows keep a value in
                            ' column D and escape the blank-cell row delete near the end.
                            If xRode.InnerText <> "" Then
                                DSPType = xRode.InnerText
                            Else
                                DSPType = "-"
                            End If

                            DSPTypelist.Add(DSPType)
                        Catch ex As Exception

                        End Try

                    Next

                    Dim XDSPREFNuMBER As XmlNodeList
                    XDSPREFNuMBER = xNode.SelectNodes("DSPEXPLVCHNUMBER")
                    For Each xRode As XmlNode In XDSPREFNuMBER
                        Try

                            If xRode.InnerText <> "" Then
                                DSPREFNuMBER = xRode.InnerText
                                ' The first six characters are cut off, then the text is trimmed
                                ' and its last character removed, so an inner text of "ABCDEF 42)"
                                ' gives " 42)" and then "42". Text shorter than six characters
                                ' throws, and the catch then adds nothing to the list for that
                                ' node.
                                DSPREFNuMBER = DSPREFNuMBER.Remove(0, 6)
                                DSPREFNuMBER = DSPREFNuMBER.Trim.Remove(DSPREFNuMBER.Trim.Length - 1)
                            Else
                                DSPREFNuMBER = "-"
                            End If

                            DSPREFNuMBERlist.Add(DSPREFNuMBER)
                        Catch ex As Exception

                        End Try

                    Next

                    Dim XDSPDEBITAMT As XmlNodeList
                    XDSPDEBITAMT = xNode.SelectNodes("DSPVCHDRAMT")


                    For Each xRode As XmlNode In XDSPDEBITAMT
                        Try
                            DSPDEBITAMT = xRode.InnerText
                            ' Minus signs are removed from debit amounts, so "-1500.00" is stored
                            ' as "1500.00"; credit amounts below are kept as given.
                            DSPDEBITAMT = DSPDEBITAMT.Replace("-", "")
                            DSPDEBITAMTlist.Add(DSPDEBITAMT)
                        Catch ex As Exception

                        End Try

                    Next


                    Dim XDSPCREDITAMT As XmlNodeList
                    XDSPCREDITAMT = xNode.SelectNodes("DSPVCHCRAMT")


                    For Each xRode As XmlNode In XDSPCREDITAMT
                        Try
                            DSPCREDITAMT = xRode.InnerText
                            DSPCREDITAMTlist.Add(DSPCREDITAMT)
                        Catch ex As Exception

                        End Try

                    Next


                    ' The count of date nodes drives the rows, and every other list is indexed
                    ' with the same i. DSPPartyLedNamelist(i) is read outside a Try, so a shorter
                    ' list throws there and the outer catch ends the parse for this ledger.
                    For i = 0 To XDSPDATE.Count - 1

                        Dim nstrRTYPE As String = DSPPartyLedNamelist(i).ToString

                        ' A line is kept when its other account is CASH in any letter case, or
                        ' when the ledger being exported is itself named CASH, in which case every
                        ' line is kept.
                        If LCase(nstrRTYPE) = LCase("CASH") Or LCase(Ledger) = LCase("CASH") Then
                            DGV_LedVch_Summary.Rows.Add()

                            Try
                                ' Each cell is written in its own Try, so one missing list entry
                                ' leaves that cell empty without losing the row. Cells 0 to 6 hold
                                ' date, ledger, other account, type, number, debit and credit,
                                ' which become sheet columns A to G.
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(0).Value = DSPDATEList.Item(i)
                            Catch ex As Exception

                            End Try


                            Try
                                ' Character references such as "&amp;" and "&#194;" are turned back for display.
                                Ledger = System.Net.WebUtility.HtmlDecode(Ledger)
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(1).Value = Ledger
                            Catch ex As Exception

                            End Try


                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(2).Value = DSPPartyLedNamelist.Item(i)
                            Catch ex As Exception

                            End Try


                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(3).Value = DSPTypelist.Item(i)
                            Catch ex As Exception

                            End Try

                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(4).Value = DSPREFNuMBERlist.Item(i)
                            Catch ex As Exception

                            End Try

                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(5).Value = DSPDEBITAMTlist.Item(i)
                            Catch ex As Exception

                            End Try

                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(6).Value = DSPCREDITAMTlist.Item(i)
                            Catch ex As Exception

                            End Try

                        Else
                            ' Continue For here applies to the inner For i loop, so only this
                            ' voucher line is skipped.
                            Continue For
                        End If

                    Next i
                Next

            Catch ex As Exception
                ' A parse failure stops the remaining lines of this ledger only, and rows already
                ' added to the grid stay.
                EndProgressBar()
                Continue For
            End Try

        Next

        ' GFName is set before either branch, so it holds this report's name whether or not any
        ' rows were found.
        GFName = "InvestAccHavingCash"

        ' With no rows from any ledger, a sheet is still added and named, holding only "No Records
        ' Found" in A1, and the method returns without the formatting below.
        If DGV_LedVch_Summary.RowCount = 0 Then
            Try
                Dim objWorksheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim SheetFileName1 As String = "InvestAccHavingCash"
                Try
                    ' ListOfSheetNames is given the base name and its result becomes the sheet
                    ' name; if that throws, the sheet keeps the name Excel gave it.
                    SheetFileName = ListOfSheetNames(SheetFileName1)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
                Catch ex As Exception

                End Try
                ' The whole sheet is selected and cleared, so the bold set two lines down applies
                ' to that full selection.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                Globals.ThisAddIn.Application.Selection.ClearContents
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "No Records Found"
                Globals.ThisAddIn.Application.Selection.Font.Bold = True
                Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Exit Sub
            Catch ex As Exception

            End Try
        Else

            ' Validation is reset here, so the check after this branch takes the formatting path
            ' whenever rows exist, whatever the last ledger returned.
            Validation = "No"
            ' The new sheet is added after the active one and becomes active, and every
            ' ActiveSheet call below refers to it.
            Dim nstrWS = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

            Dim SheetFileName1 As String = "InvestAccHavingCash"
            Try
                SheetFileName = ListOfSheetNames(SheetFileName1)
                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
            Catch ex As Exception

            End Try

            Try
                Delimiters()
            Catch ex As Exception

            End Try

            Dim j As Integer = Nothing

            ' Row 1 gets the grid's column header texts, one cell per grid column.
            For j = 0 To DGV_LedVch_Summary.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1) = DGV_LedVch_Summary.Columns(j).HeaderText.ToString()
            Next

            Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            With xlWorkSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True

                ' The grid is copied as Unicode text without headers. SelectAll plus
                ' GetClipboardContent gives tab-separated rows, which Paste spreads over the
                ' cells.
                DGV_LedVch_Summary.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_LedVch_Summary.SelectAll()
                Dim clipText As String = TryCast(DGV_LedVch_Summary.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(clipText, TextDataFormat.UnicodeText)

                ' The target starts at A2 under the headers and ends on row RowCount + 1, so 10
                ' grid rows fill rows 2 to 11.
                .Range("A2:" & ConvertToLetter(DGV_LedVch_Summary.ColumnCount) & DGV_LedVch_Summary.RowCount + 1, misValue).Select()
                .Paste()
                Clipboard.Clear()
            End With
            releaseObject1(xlWorkSheet)

            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            Dim a5 As Object
            ' After the autofit, any used column wider than 80 is capped at 80 and set to wrap, so
            ' long text grows a row taller instead of wider.
            For a5 = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, a5 + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, a5 + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, a5 + 1).select
            Next

        End If

        GlobalVariable1.FreezeHeaderRow()
        ' Both branches remove the CDate wrapper from column A. The first swallows any error,
        ' while the second does the removal without a Try and then goes on to format the sheet.
        If (DGV_LedVch_Summary.RowCount = 0) Or (Validation = "Yes") Then

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
                ' Removing the CDate(' prefix here and the ') suffix next leaves only the date
                ' text that was inside the wrapper.
                Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=Excel.XlLookAt.xlPart,
                           SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False,
                           ReplaceFormat:=False)

                Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=Excel.XlLookAt.xlPart,
                           SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False,
                           ReplaceFormat:=False)

            Catch ex As Exception

            End Try
        Else
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
            Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=Excel.XlLookAt.xlPart,
                           SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False,
                           ReplaceFormat:=False)

            Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=Excel.XlLookAt.xlPart,
                           SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False,
                           ReplaceFormat:=False)

            Try
                HormoniseColName()
            Catch ex As Exception

            End Try


            Try


                Globals.ThisAddIn.Application.Range("A1").Select()
                ' AutoFilter on the single cell A1 applies to the current region around it,
                ' covering the header row and the pasted rows.
                Globals.ThisAddIn.Application.Selection.AutoFilter
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            Try

                ' Column A and columns D to F are right-aligned, B, C and G are left-aligned, and
                ' row 1 is then set left again in the step after the number style.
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

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").EntireColumn.Select()

                ' Columns F and G, which hold debit and credit, get the built-in Comma number
                ' style.
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception

            End Try

            Try


                ' Rows whose column D cell is blank are deleted. SpecialCells throws when there is
                ' no blank cell, and the catch lets the method carry on.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("D").SpecialCells(Excel.XlCellType.xlCellTypeBlanks).EntireRow.Delete()

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()


                ' The sort is set on the worksheet named by LedgerName1, with keys A, then D, then
                ' E, all ascending, and row 1 treated as a header. If no sheet has that name, the
                ' call throws and the sort is skipped.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Clear()
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("A2:A1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("D2:D1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("E2:E1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
                With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort
                    .SetRange(Globals.ThisAddIn.Application.Range("A1:XFD1048576"))
                    .Header = Excel.XlYesNoGuess.xlYes
                    .MatchCase = False
                    .Orientation = Excel.Constants.xlTopToBottom
                    .SortMethod = Excel.XlSortMethod.xlPinYin
                    .Apply()
                End With

            Catch ex As Exception

            End Try

            Try
                ' The fallback XML file from the parse step is deleted here, only on the path
                ' where rows were found.
                If (System.IO.File.Exists(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")) Then
                    System.IO.File.Delete(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try
        End If

    End Sub
End Class
