' Builds a voucher listing for each checked ledger in Chk_ListOfLedgers and writes it to a new
' Excel worksheet. For each ledger, the name is escaped for XML and placed into RequestXML
' together with a period running from gReMinVal to gReMaxVal. Response_TallyRequest supplies the
' reply, which is repaired and cleaned as text, parsed with XmlDocument, and turned into one
' DGV_LedVch_Summary row per voucher date. After the loop, an empty grid produces a sheet with a
' "No Records Found" note. Otherwise the grid is pasted under a header row into a sheet named
' "Vch_" plus ListOfSheetNames(GFName), then formatted, pruned, sorted, optionally passed to
' AddingParentAndPrimaryGroup, and filtered. Form fields such as Ledger, SelectedLedgerName,
' RequestXML, Validation and NoRecord_All carry state between these steps.
Imports System.Text.RegularExpressions
Imports System.Xml
Imports Microsoft.Office.Interop
Imports Microsoft.Win32
Imports System.Net.Http.Headers
Imports System.Net.Http
Imports MixpanelDotNet
Imports MixpanelDotNet.Models.Events
Imports Newtonsoft.Json
Imports PRISAREX_GRD
Imports PRISAREX_PF
Imports System.Management
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Window
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Core
Imports DGVPrinterHelper
Imports System.Data.Odbc
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.Runtime.InteropServices
Imports System.Drawing.Printing
Imports System.IO
Imports System.Security.Permissions
Imports System.Globalization.CultureInfo
Imports System.Xml.Linq


Partial Public Class Frm_Audit_Compliances
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes no arguments and returns nothing. It reads the form's ledger list, radio buttons and
    ''' check boxes, and its results are the grid contents and the sheets it adds to the active
    ''' workbook. Almost every step is wrapped in its own Try with an empty catch, so a single step
    ''' that fails is skipped and the remaining steps still run.
    ''' </summary>
    Private Sub ListOfLedgersDetails4Ledgers()
        ' Screen updating and alert dialogs are turned off before the many sheet insertions,
        ' selections and deletions below. With DisplayAlerts off, the later deletion of the
        ' scratch sheet goes through without a confirmation prompt.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' The grid is emptied first so that rows from an earlier run do not mix with this one. The
        ' zero-row test after the loop relies on the grid starting empty.
        DGV_LedVch_Summary.Rows.Clear()
        DGV_LedVch_Summary.DataSource = Nothing
        Dim Response_Data2 As String
        Try
            ' SelectAll is applied to the ledger list before the loop, and the loop reads only
            ' CheckedItems. If SelectAll throws, the error is swallowed and only the items that
            ' were already checked get processed.
            Call SelectAll(Chk_ListOfLedgers)
        Catch ex As Exception

        End Try
        StartProgressBar1()
        Response_Data2 = Nothing
        ' RequestXML is a shared form field that is rebuilt for each ledger. Response_TallyRequest
        ' is called with no arguments right after it is set.
        RequestXML = Nothing
        ' One pass per checked ledger: escape the name, request its vouchers, clean and parse the
        ' reply, then append rows to the grid. Any Continue For leaves that ledger with no rows.
        For Each checkeditem As Object In Chk_ListOfLedgers.CheckedItems

            Ledger = checkeditem.ToString()
            ' Each check below runs in turn, so every listed character found is handled. Double
            ' quotes are removed rather than escaped, so such a ledger is requested under a
            ' different name.
            If (Ledger.Contains("&")) Then
                Try
                    ' The ampersand has to be escaped before the angle brackets and the accented
                    ' letters, because those later steps insert their own "&" characters, which
                    ' must stay single. Example: "A<B & C" becomes "A&lt;B &amp; C", not
                    ' "A&amp;lt;B &amp; C".
                    Ledger = Ledger.Replace("&", "&amp;")
                Catch ex As Exception

                End Try
            End If
            ' Angle brackets become entities so the name cannot open or close a tag inside
            ' LEDGERNAME.
            Ledger = Ledger.Replace("<", "&lt;").Replace(">", "&gt;")
            If (Ledger.Contains(""""c)) Then
                Try
                    Ledger = Ledger.Replace("""", "")
                Catch ex As Exception
                End Try
            End If
            If (Ledger.Contains("Â")) Then
                Try
                    ' From here on, each listed accented letter is replaced by its decimal numeric
                    ' character reference. The reply handling further down looks for these same
                    ' reference strings to decide how to repair the returned text.
                    Ledger = Ledger.Replace("Â", "&#194;")
                Catch ex As Exception
                End Try
            End If
            If (Ledger.Contains("Ĉ")) Then
                Try
                    Ledger = Ledger.Replace("Ĉ", "&#264;")
                Catch ex As Exception
                End Try
            End If
            If (Ledger.Contains("Ê")) Then
                Try
                    Ledger = Ledger.Replace("Ê", "&#202;")
                Catch ex As Exception
                End Try
            End If
            If (Ledger.Contains("Ĝ")) Then
                Try
                    Ledger = Ledger.Replace("Ĝ", "&#284;")
                Catch ex As Exception
                End Try
            End If
            If (Ledger.Contains("Ĥ")) Then
                Try
                    Ledger = Ledger.Replace("Ĥ", "&#292;")
                Catch ex As Exception
                End Try
            End If
            If (Ledger.Contains("Î")) Then
                Try
                    Ledger = Ledger.Replace("Î", "&#206;")
                Catch ex As Exception
                End Try
            End If
            If (Ledger.Contains("Ĵ")) Then
                Try
                    Ledger = Ledger.Replace("Ĵ", "&#308;")
                Catch ex As Exception
                End Try
            End If
            If (Ledger.Contains("Ô")) Then
                Try
                    Ledger = Ledger.Replace("Ô", "&#212;")
                Catch ex As Exception
                End Try
            End If
            If (Ledger.Contains("Ŝ")) Then
                Try
                    Ledger = Ledger.Replace("Ŝ", "&#348;")
                Catch ex As Exception
                End Try
            End If
            If (Ledger.Contains("Û")) Then
                Try
                    Ledger = Ledger.Replace("Û", "&#219;")
                Catch ex As Exception
                End Try
            End If
            If (Ledger.Contains("Ŵ")) Then
                Try
                    Ledger = Ledger.Replace("Ŵ", "&#372;")
                Catch ex As Exception
                End Try
            End If
            If (Ledger.Contains("Ŷ")) Then
                Try
                    Ledger = Ledger.Replace("Ŷ", "&#374;")
                Catch ex As Exception
                End Try
            End If
            If (Ledger.Contains("Ẑ")) Then
                Try
                    Ledger = Ledger.Replace("Ẑ", "&#7824;")
                Catch ex As Exception
                End Try
            End If
            If (Ledger.Contains("â")) Then
                Try
                    Ledger = Ledger.Replace("â", "&#226;")
                Catch ex As Exception
                End Try
            End If
            If (Ledger.Contains("ĉ")) Then
                Try
                    Ledger = Ledger.Replace("ĉ", "&#265;")
                Catch ex As Exception
                End Try
            End If
            If (Ledger.Contains("ê")) Then
                Try
                    Ledger = Ledger.Replace("ê", "&#234;")
                Catch ex As Exception
                End Try
            End If
            If (Ledger.Contains("ĝ")) Then
                Try
                    Ledger = Ledger.Replace("ĝ", "&#285;")
                Catch ex As Exception
                End Try
            End If
            If (Ledger.Contains("ĥ")) Then
                Try
                    Ledger = Ledger.Replace("ĥ", "&#293;")
                Catch ex As Exception
                End Try
            End If
            If (Ledger.Contains("î")) Then
                Try
                    Ledger = Ledger.Replace("î", "&#238;")
                Catch ex As Exception
                End Try
            End If
            If (Ledger.Contains("ĵ")) Then
                Try
                    Ledger = Ledger.Replace("ĵ", "&#309;")
                Catch ex As Exception
                End Try
            End If
            If (Ledger.Contains("ô")) Then
                Try
                    Ledger = Ledger.Replace("ô", "&#244;")
                Catch ex As Exception
                End Try
            End If
            If (Ledger.Contains("ŝ")) Then
                Try
                    Ledger = Ledger.Replace("ŝ", "&#349;")
                Catch ex As Exception
                End Try
            End If
            If (Ledger.Contains("û")) Then
                Try
                    Ledger = Ledger.Replace("û", "&#251;")
                Catch ex As Exception
                End Try
            End If
            If (Ledger.Contains("ŵ")) Then
                Try
                    Ledger = Ledger.Replace("ŵ", "&#373;")
                Catch ex As Exception
                End Try
            End If
            If (Ledger.Contains("ŷ")) Then
                Try
                    Ledger = Ledger.Replace("ŷ", "&#375;")
                Catch ex As Exception
                End Try
            End If
            If (Ledger.Contains("ẑ")) Then
                Try
                    Ledger = Ledger.Replace("ẑ", "&#7825;")
                Catch ex As Exception
                End Try
            Else
                Ledger = Ledger
            End If

            ' SelectedLedgerName gets the escaped form, for example "A &amp; B", not the text
            ' shown in the list.
            SelectedLedgerName = Ledger

            ' A failure while building the request, calling Response_TallyRequest or repairing
            ' characters lands in the catch below. That catch shows a message and moves on to the
            ' next ledger.
            Try
                'Choose Request Xml command
                If Rb_TallyGateway.Checked Then
                    ' Asks for the Ledger Vouchers report for this one ledger in XML form. The
                    ' TDLMESSAGE part changes the report so that voucher numbers are exploded
                    ' while the general explode and narration flags stay off. It also fixes the
                    ' period as a day-month prefix joined to gReMinVal up to another joined to
                    ' gReMaxVal.
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST>" &
                                   "<TYPE>Data</TYPE><ID>Ledger Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES>" &
                                   "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><LEDGERNAME>" & Ledger & "</LEDGERNAME></STATICVARIABLES><TDL>" &
                                   "<TDLMESSAGE><REPORT NAME=""Ledger Vouchers"" ISMODIFY=""Yes""><ADD> SET:ExplodeVNum :""Yes""</ADD>" &
                                   "<ADD> SET: ExplodeFlag :""No""</ADD><ADD> SET: SVFROMDATE :""01/04/" & gReMinVal & """</ADD><ADD> SET: SVTODATE :""31/03/" & gReMaxVal & """" &
                                   "</ADD><ADD> SET:ExplodeNarrFlag :""No""</ADD>" &
                                   "</REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"

                ElseIf Rb_Custom.Checked Then
                    ' This text is the same as in the other branch, so the radio button choice
                    ' does not change the request. If neither button is checked, RequestXML keeps
                    ' whatever value it already held.
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST>" &
                                  "<TYPE>Data</TYPE><ID>Ledger Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES>" &
                                  "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><LEDGERNAME>" & Ledger & "</LEDGERNAME></STATICVARIABLES><TDL>" &
                                  "<TDLMESSAGE><REPORT NAME=""Ledger Vouchers"" ISMODIFY=""Yes""><ADD> SET:ExplodeVNum :""Yes""</ADD>" &
                                  "<ADD> SET: ExplodeFlag :""No""</ADD><ADD> SET: SVFROMDATE :""01/04/" & gReMinVal & """</ADD><ADD> SET: SVTODATE :""31/03/" & gReMaxVal & """" &
                                  "</ADD><ADD> SET:ExplodeNarrFlag :""No""</ADD>" &
                                  "</REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"

                End If
                Response_Data2 = Nothing
                ' If Response_TallyRequest returns Nothing, control reaches the outer catch no
                ' later than the Contains test below, since calling a method on Nothing throws
                ' there.
                Response_Data2 = Response_TallyRequest()

                ' Only the first reference matched in this ElseIf chain is used. Every "?" and
                ' every U+FFFD replacement character in the whole reply becomes that one letter.
                ' Example: "Ĉat" was sent as "&#264;at", so a reply reading "?at" turns back into
                ' "Ĉat", and any other "?" in the reply also becomes "Ĉ".
                If Ledger.Contains("&#194;") Then
                    Try
                        Response_Data2 = Response_Data2.Replace("?", "Â")
                    Catch ex As Exception
                    End Try
                    Try
                        Response_Data2 = Response_Data2.Replace("�", "Â")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#264;") Then
                    Try
                        Response_Data2 = Response_Data2.Replace("?", "Ĉ")
                    Catch ex As Exception
                    End Try
                    Try
                        Response_Data2 = Response_Data2.Replace("�", "Ĉ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#202;") Then
                    Try
                        Response_Data2 = Response_Data2.Replace("?", "Ê")
                    Catch ex As Exception
                    End Try
                    Try
                        Response_Data2 = Response_Data2.Replace("�", "Ê")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#284;") Then
                    Try
                        Response_Data2 = Response_Data2.Replace("?", "Ĝ")
                    Catch ex As Exception
                    End Try
                    Try
                        Response_Data2 = Response_Data2.Replace("�", "Ĝ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#292;") Then
                    Try
                        Response_Data2 = Response_Data2.Replace("?", "Ĥ")
                    Catch ex As Exception
                    End Try
                    Try
                        Response_Data2 = Response_Data2.Replace("�", "Ĥ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#206;") Then
                    Try
                        Response_Data2 = Response_Data2.Replace("?", "Î")
                    Catch ex As Exception
                    End Try
                    Try
                        Response_Data2 = Response_Data2.Replace("�", "Î")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#308;") Then
                    Try
                        Response_Data2 = Response_Data2.Replace("?", "Ĵ")
                    Catch ex As Exception
                    End Try
                    Try
                        Response_Data2 = Response_Data2.Replace("�", "Ĵ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#212;") Then
                    Try
                        Response_Data2 = Response_Data2.Replace("?", "Ô")
                    Catch ex As Exception
                    End Try
                    Try
                        Response_Data2 = Response_Data2.Replace("�", "Ô")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#348;") Then
                    Try
                        Response_Data2 = Response_Data2.Replace("?", "Ŝ")
                    Catch ex As Exception
                    End Try
                    Try
                        Response_Data2 = Response_Data2.Replace("�", "Ŝ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#219;") Then
                    Try
                        Response_Data2 = Response_Data2.Replace("?", "Û")
                    Catch ex As Exception
                    End Try
                    Try
                        Response_Data2 = Response_Data2.Replace("�", "Û")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#372;") Then
                    Try
                        Response_Data2 = Response_Data2.Replace("?", "Ŵ")
                    Catch ex As Exception
                    End Try
                    Try
                        Response_Data2 = Response_Data2.Replace("�", "Ŵ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#374;") Then
                    Try
                        Response_Data2 = Response_Data2.Replace("?", "Ŷ")
                    Catch ex As Exception
                    End Try
                    Try
                        Response_Data2 = Response_Data2.Replace("�", "Ŷ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#7824;") Then
                    Try
                        Response_Data2 = Response_Data2.Replace("?", "Ẑ")
                    Catch ex As Exception
                    End Try
                    Try
                        Response_Data2 = Response_Data2.Replace("�", "Ẑ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#226;") Then
                    Try
                        Response_Data2 = Response_Data2.Replace("?", "â")
                    Catch ex As Exception
                    End Try
                    Try
                        Response_Data2 = Response_Data2.Replace("�", "â")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#265;") Then
                    Try
                        Response_Data2 = Response_Data2.Replace("?", "ĉ")
                    Catch ex As Exception
                    End Try
                    Try
                        Response_Data2 = Response_Data2.Replace("�", "ĉ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#234;") Then
                    Try
                        Response_Data2 = Response_Data2.Replace("?", "ê")
                    Catch ex As Exception
                    End Try
                    Try
                        Response_Data2 = Response_Data2.Replace("�", "ê")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#285;") Then
                    Try
                        Response_Data2 = Response_Data2.Replace("?", "ĝ")
                    Catch ex As Exception
                    End Try
                    Try
                        Response_Data2 = Response_Data2.Replace("�", "ĝ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#293;") Then
                    Try
                        Response_Data2 = Response_Data2.Replace("?", "ĥ")
                    Catch ex As Exception
                    End Try
                    Try
                        Response_Data2 = Response_Data2.Replace("�", "ĥ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#238;") Then
                    Try
                        Response_Data2 = Response_Data2.Replace("?", "î")
                    Catch ex As Exception
                    End Try
                    Try
                        Response_Data2 = Response_Data2.Replace("�", "î")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#309;") Then
                    Try
                        Response_Data2 = Response_Data2.Replace("?", "ĵ")
                    Catch ex As Exception
                    End Try
                    Try
                        Response_Data2 = Response_Data2.Replace("�", "ĵ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#244;") Then
                    Try
                        Response_Data2 = Response_Data2.Replace("?", "ô")
                    Catch ex As Exception
                    End Try
                    Try
                        Response_Data2 = Response_Data2.Replace("�", "ô")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#349;") Then
                    Try
                        Response_Data2 = Response_Data2.Replace("?", "ŝ")
                    Catch ex As Exception
                    End Try
                    Try
                        Response_Data2 = Response_Data2.Replace("�", "ŝ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#251;") Then
                    Try
                        Response_Data2 = Response_Data2.Replace("?", "û")
                    Catch ex As Exception
                    End Try
                    Try
                        Response_Data2 = Response_Data2.Replace("�", "û")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#373;") Then
                    Try
                        Response_Data2 = Response_Data2.Replace("?", "ŵ")
                    Catch ex As Exception
                    End Try
                    Try
                        Response_Data2 = Response_Data2.Replace("�", "ŵ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#375;") Then
                    Try
                        Response_Data2 = Response_Data2.Replace("?", "ŷ")
                    Catch ex As Exception
                    End Try
                    Try
                        Response_Data2 = Response_Data2.Replace("�", "ŷ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#7825;") Then
                    Try
                        Response_Data2 = Response_Data2.Replace("?", "ẑ")
                    Catch ex As Exception
                    End Try
                    Try
                        Response_Data2 = Response_Data2.Replace("�", "ẑ")
                    Catch ex As Exception
                    End Try
                Else
                    ' When the name has no listed accented letter, every "?" is removed from the
                    ' reply instead of being replaced, and replacement characters are left as they
                    ' are.
                    Response_Data2 = Response_Data2.Replace("?", "")

                End If

                ' An empty ENVELOPE means no vouchers came back for this ledger and period.
                ' Validation is set to "Yes", and Continue For skips HttpReplace, parsing and row
                ' creation for it.
                If (Response_Data2.Contains("<ENVELOPE></ENVELOPE>")) Then
                    Validation = "Yes"
                    Continue For
                Else
                    Validation = "No"

                    Try
                        ' HttpReplace takes no arguments, so it cannot change the local
                        ' Response_Data2. It also runs again right after this Try block whenever
                        ' the reply was not empty.
                        Call HttpReplace()
                    Catch ex As Exception
                    End Try


                    Response_Data2 = Response_Data2

                End If

            Catch ex As Exception
                ' After this message the loop skips this ledger and goes on to the next one.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("No response received from Tally", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                EndProgressBar()
                Continue For

            End Try

            Try
                Call HttpReplace()
            Catch ex As Exception

            End Try
            Dim XMLData As String = Nothing
            XMLData = Nothing
            XMLData = RTxt_XML.Text
            XMLData = Response_Data2


            ' The reply text goes onto the clipboard, which is cleared further down after the
            ' scratch sheet has been removed.
            Clipboard.SetText(XMLData)

            Dim myRange As Object
            ' Worksheets.Add with an After argument inserts a sheet after the active one and makes
            ' the new sheet active. The active sheet is deleted further down, so this sheet exists
            ' only while the reply is being cleaned.
            myRange = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(Type.Missing, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name), Type.Missing, Type.Missing)
            Try
                ' CR and LF are each turned into a space before the tag edits below. The search
                ' strings in those edits expect the reply on one line, with spaces where the line
                ' breaks used to be.
                XMLData = XMLData.Replace(vbCr, " ")
            Catch ex As Exception

            End Try
            Try
                XMLData = XMLData.Replace(vbLf, " ")
            Catch ex As Exception

            End Try

            ' Empty DSPVCHDATE elements are dropped so they are not read as dates. The number of
            ' date nodes decides how many grid rows this ledger gets.
            If XMLData.Contains("<DSPVCHDATE></DSPVCHDATE>") Then
                XMLData = XMLData.Replace("<DSPVCHDATE></DSPVCHDATE>", "")
            End If

            If XMLData.Contains("</DSPVCHCRAMT>") Then
                ' An empty VCHLEDNARREXPLOSION is inserted after each DSPVCHCRAMT. The next test
                ' removes the inserted element again wherever the reply already has a
                ' VCHLEDNARREXPLOSION exactly six spaces after the credit amount. With that
                ' spacing, each credit amount ends up followed by one such element.
                XMLData = XMLData.Replace("</DSPVCHCRAMT>", "</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>")
            End If

            If XMLData.Contains("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>") Then
                XMLData = XMLData.Replace("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>", "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>")
            End If


            Response_Data2 = XMLData


            Try
                ' All double quote characters are stripped from the reply, and white space is
                ' trimmed from both ends.
                Response_Data2 = Response_Data2.Replace(Chr(34), "").Trim()
            Catch ex As Exception

            End Try
            Try
                Clipboard.Clear()
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' With DisplayAlerts off, this removes the sheet added above without a prompt. If
                ' the deletion fails, the error is ignored and the extra sheet stays.
                Globals.ThisAddIn.Application.ActiveSheet.Delete()
            Catch ex As Exception

            End Try

            EndProgressBar()

            ' Ledger still holds its escaped form here, so the progress text shows "&amp;" or
            ' numeric entities.
            processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")

            ' An empty reply (Nothing also compares equal to vbNullString here) only stops the
            ' progress bar and skips the entity clean-up. Parsing is still attempted below.
            If (Response_Data2 = vbNullString) Then
                EndProgressBar()
            Else
                Try
                    Dim input = Response_Data2
                    ' The regex removes, without decoding, the numeric references for CR+LF, LF
                    ' alone and CR alone, plus the &quot; entity. The pair comes first in the
                    ' alternation so it goes in one match. Example: "Line1&#13;&#10;Line2
                    ' &quot;x&quot;" becomes "Line1Line2 x".
                    Dim pattern = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    Dim result = pattern.Replace(input, "")

                    Response_Data2 = result
                Catch ex As Exception

                End Try

            End If

            Try
                ' Characters with code 5 are replaced by spaces before parsing.
                Response_Data2 = Response_Data2.Replace(Chr(5), " ")
            Catch ex As Exception

            End Try
            Try
                Dim doc As New XmlDocument
                Try
                    ' If the string will not load, GetNewXMLFile receives the same text, and the
                    ' document is then loaded from test_Db.XML under pfFolderPath\PRISAREX\T_CAAT.
                    ' An error there falls to the outer catch, which adds the ledger to
                    ' NoRecord_All. The file is deleted only at the end of the branch that writes
                    ' rows.
                    doc.Load(New StringReader(Response_Data2))
                Catch ex As Exception
                    GetNewXMLFile(Response_Data2)

                    doc.Load(pfFolderPath & "\PRISAREX\T_CAAT\" & "test_Db.XML")
                End Try
                Try
                    Response_Data2 = Response_Data2.Replace("&amp:", "&")
                Catch ex As Exception

                End Try

                'Read Specific Nodes
                Dim AllNodes As XmlNodeList = doc.DocumentElement.SelectNodes("/ENVELOPE")
                Dim trow As XmlNodeList
                Dim DSPVCHDATE As String = Nothing
                Dim LedAccount As String = Nothing
                Dim VchType As String = Nothing
                Dim VchNumber As String = Nothing
                Dim DrAMT As String = Nothing
                Dim CrAMT As String = Nothing
                ' ''Creating Array List
                Dim TempArrayList_DSPVCHDATE As New ArrayList
                ' The six lists are parallel: entry i of each is meant to describe voucher line i.
                ' The row loop below joins them by that index alone.
                Dim TempArrayList_LedAccount As New ArrayList
                Dim TempArrayList_VchType As New ArrayList
                Dim TempArrayList_VchNumber As New ArrayList
                Dim TempArrayList_DrAMT As New ArrayList
                Dim TempArrayList_CrAMT As New ArrayList
                ' AllNodes comes from the absolute path /ENVELOPE, so this body runs for the root
                ' element. Its direct children are collected in document order, one list per tag
                ' name.
                For Each nodes As XmlNode In AllNodes
                    Dim i As Integer = 0


                    'Date
                    Dim trowDate As XmlNodeList = nodes.SelectNodes("DSPVCHDATE")
                    For Each node As XmlNode In trowDate


                        Try
                            DSPVCHDATE = node.InnerText

                            ' The date text is wrapped as CDate('...') and stays that way through
                            ' the grid and the paste. The sheet clean-up later removes the wrapper
                            ' from column A. Example: "X" is stored as "CDate('X')" and ends up in
                            ' the cell as "X".
                            DSPVCHDATE = "CDate('" & DSPVCHDATE & "')"
                            TempArrayList_DSPVCHDATE.Add(DSPVCHDATE)

                        Catch ex As Exception
                        End Try

                    Next
                    'Ledger Group
                    trow = nodes.SelectNodes("DSPVCHLEDACCOUNT")
                    For Each node As XmlNode In trow

                        Try
                            LedAccount = node.InnerText
                            ' Account text is added as returned, including empty text. This list
                            ' therefore lines up with the dates only while the reply has one
                            ' DSPVCHLEDACCOUNT per date.
                            TempArrayList_LedAccount.Add(LedAccount)

                        Catch ex As Exception
                        End Try

                    Next
                    'Party ledger
                    trow = nodes.SelectNodes("DSPVCHTYPE")
                    For Each node As XmlNode In trow

                        Try
                            If node.InnerText <> "" Then
                                VchType = node.InnerText

                            Else
                                ' Empty voucher type text becomes "-". A blank column D cell on
                                ' the sheet therefore comes from a missing list entry, not from
                                ' empty text, and such rows are deleted later.
                                VchType = "-"
                            End If
                            TempArrayList_VchType.Add(VchType)

                        Catch ex As Exception
                        End Try

                    Next
                    'Amount
                    trow = nodes.SelectNodes("DSPEXPLVCHNUMBER")
                    For Each node As XmlNode In trow

                        Try
                            If node.InnerText <> "" Then
                                VchNumber = node.InnerText
                                ' The first six characters are cut, then the last one. For
                                ' example, "abcdef12)" gives "12". A value under seven
                                ' characters throws and adds "-", so later voucher numbers keep
                                ' their rows.
                                VchNumber = (VchNumber.Remove(0, 6))
                                VchNumber = VchNumber.Trim.Remove(VchNumber.Trim.Length - 1)


                            Else
                                VchNumber = "-"
                            End If
                            TempArrayList_VchNumber.Add(VchNumber)

                        Catch ex As Exception
                            TempArrayList_VchNumber.Add("-")
                        End Try

                    Next

                    'Dr AMOUNT
                    trow = nodes.SelectNodes("DSPVCHDRAMT")
                    For Each node As XmlNode In trow

                        Try
                            DrAMT = node.InnerText
                            ' All minus signs are removed, so a debit returned as "-1500.00" is
                            ' stored as "1500.00". Credit amounts below are kept exactly as
                            ' returned.
                            DrAMT = DrAMT.Replace("-", "")
                            TempArrayList_DrAMT.Add(DrAMT)

                        Catch ex As Exception
                        End Try

                    Next

                    'Cr AMOUNT
                    trow = nodes.SelectNodes("DSPVCHCRAMT")
                    For Each node As XmlNode In trow

                        Try
                            CrAMT = node.InnerText

                            TempArrayList_CrAMT.Add(CrAMT)

                        Catch ex As Exception
                        End Try

                    Next

                    ' The count of date nodes sets how many rows this ledger gets. Where another
                    ' list is shorter, its index throws, the catch leaves that one cell empty, and
                    ' the row is still kept.
                    For i = 0 To trowDate.Count - 1

                        DGV_LedVch_Summary.Rows.Add()
                        Try ''V.Date
                            ' Each cell write targets the last grid row, which is the row just
                            ' added by Rows.Add.
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(0).Value = TempArrayList_DSPVCHDATE(i)

                        Catch ex As Exception

                        End Try
                        Try ''Ledger
                            ' The cell takes the ledger's own name, not the escaped form sent in
                            ' the request.
                            Ledger = Ledger.Replace("&amp;", "&")
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(1).Value = checkeditem.ToString()

                        Catch ex As Exception

                        End Try
                        Try ''Ledger Group
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(2).Value = TempArrayList_LedAccount(i)

                        Catch ex As Exception

                        End Try
                        Try ''Party Ledger
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(3).Value = TempArrayList_VchType(i)

                        Catch ex As Exception

                        End Try
                        Try ''Amount
                            ' Column E receives the trimmed voucher number, or "-" when the text
                            ' was empty or too short to cut.
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(4).Value = TempArrayList_VchNumber(i)

                        Catch ex As Exception

                        End Try
                        Try ''Dr.Amount
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(5).Value = TempArrayList_DrAMT(i)

                        Catch ex As Exception

                        End Try
                        Try ''Cr.Amount
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(6).Value = TempArrayList_CrAMT(i)

                        Catch ex As Exception

                        End Try
                    Next
                Next

            Catch ex As Exception
                ' A parse or row-building failure records Ledger here. The name is still in its
                ' escaped form unless the row loop has already turned "&amp;" back into "&". Rows
                ' already added for this ledger remain in the grid.
                NoRecord_All.Add(Ledger)
                EndProgressBar()

            End Try
        Next
        ' This test covers all ledgers together: a single ledger with rows is enough to take the
        ' export branch.
        If DGV_LedVch_Summary.RowCount = 0 Then
            EndProgressBar()
            Dim myRange As Object
            ' A new sheet after the active one receives only a bold "No Records Found" in A1.
            myRange = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(Type.Missing, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name), Type.Missing, Type.Missing)

            Dim FName As String = GFName
            Try
                ' The sheet is named "Vch_" plus the result of ListOfSheetNames for GFName. If
                ' renaming fails, the sheet keeps its default name and processing continues.
                SheetFileName = ListOfSheetNames(FName)
                Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.Selection.Font.Bold = True
            Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()

        Else
            Validation = "No"
            Dim myRange As Object
            myRange = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(Type.Missing, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name), Type.Missing, Type.Missing)

            Dim FName As String = GFName
            Try
                SheetFileName = ListOfSheetNames(FName)
                Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
            Catch ex As Exception
            End Try

            Try
                Call Delimiters()
            Catch ex As Exception
            End Try

            Dim J As Integer = 0
            ' Row 1 gets the grid's column header texts, with grid column J written to sheet
            ' column J + 1.
            For J = 0 To DGV_LedVch_Summary.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, J + 1) = DGV_LedVch_Summary.Columns(J).HeaderText.ToString
            Next
            Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            With xlWorkSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True
                ' Header text is left out of the copy because row 1 already holds the headers, so
                ' the copied block starts with the first data row.
                DGV_LedVch_Summary.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_LedVch_Summary.SelectAll()
                ' The grid's clipboard content is read as Unicode text, which is tab-separated
                ' with one line per row. It is placed back on the clipboard so that Paste spreads
                ' it across cells.
                Dim copiedData3 = TryCast(DGV_LedVch_Summary.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(copiedData3, TextDataFormat.UnicodeText)

                ' The target runs from A2 to the column named by ConvertToLetter(ColumnCount),
                ' ending at row RowCount + 1 because the header takes row 1. Example: 50 grid rows
                ' end at row 51.
                .Range("A2:" & ConvertToLetter(DGV_LedVch_Summary.ColumnCount) & DGV_LedVch_Summary.RowCount + 1, misValue).Select()
                .Paste()
                System.Windows.Forms.Clipboard.Clear()
            End With
            releaseObject1(xlWorkSheet)


            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.Freezepanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).entirerow.font.bold = True

            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            Dim objAppExcel As Object
            ' Each used column has already been autofitted. Any column still wider than 80 is cut
            ' to 80 and set to wrap, so long text grows downward instead of sideways.
            For objAppExcel = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count() - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, objAppExcel + 1).entirecolumn.select()

                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then

                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, objAppExcel + 1).entirecolumn.WrapText = True
                End If

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, objAppExcel + 1).select()

            Next
            Call FreezeHeaderRow()
            If DGV_LedVch_Summary.RowCount = 0 Or Validation = "Yes" Then
                Exit Sub
            End If
            ''Repalce CDate('  with null

            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()

            ' Only column A is searched, with partial matching. Removing "CDate('" and then "')"
            ' leaves the bare date text in each cell.
            Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=XlLookAt.xlPart _
                                                            , SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False _
                                                            , ReplaceFormat:=False)
            'Replace ')
            Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=XlLookAt.xlPart _
               , SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False _
               , ReplaceFormat:=False)

            Try
                Call HormoniseColName()
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                ' In the grid's cell order, A holds the date, B to D the ledger, account and
                ' voucher type, and E to G the voucher number, debit and credit. A and E to G are
                ' right-aligned, and B to D left-aligned.
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:D2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.Range("E2:G2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception
            End Try
            Try

                Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").EntireColumn.Select()
                ' F and G hold the debit and credit amounts and get Excel's built-in Comma style.
                Globals.ThisAddIn.Application.Selection.Style = "Comma"

            Catch ex As Exception
            End Try
            Try
                ' The header row is switched to left alignment here, after the centring applied
                ' earlier.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try
            Try
                ' Rows whose column D cell is blank are deleted. SpecialCells throws when no blank
                ' cells exist, and the catch treats that as nothing to delete.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("D").SpecialCells(XlCellType.xlCellTypeBlanks).EntireRow.Delete
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                ' The Sort object belongs to the sheet named by LedgerName1, while its keys and
                ' range come from the active sheet through Application.Range. If no sheet has that
                ' name, the error is caught and no sort takes place.
                With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort
                    .SortFields.Clear()
                    ' Rows are ordered by column A, then D, then E, all ascending, over whole
                    ' columns below the header. Row 1 is treated as the header, and matching
                    ' ignores case.
                    .SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("A2:A1048576"), SortOn:=XlSortOn.xlSortOnValues,
                                    Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                    .SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("D2:D1048576"), SortOn:=XlSortOn.xlSortOnValues,
                                    Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                    .SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("E2:E1048576"), SortOn:=XlSortOn.xlSortOnValues,
                                    Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)


                    .SetRange(Globals.ThisAddIn.Application.Range("A1:XFD1048576"))
                    .Header = XlYesNoGuess.xlYes
                    .MatchCase = False
                    .Orientation = Microsoft.Office.Interop.Excel.Constants.xlBoth
                    .SortMethod = XlSortMethod.xlPinYin
                    .Apply()
                End With
            Catch ex As Exception

            End Try

            Try
                ' AddingParentAndPrimaryGroup runs when either box is checked. The blocks below
                ' then remove the columns that belong to whichever box is unchecked.
                If Chk_Parent.Checked = True Or Chk_PrimaryGroup.Checked = True Then
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ScreenUpdating = False

                    ActShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                    AddingParentAndPrimaryGroup()
                End If
            Catch ex As Exception
            End Try

            If Chk_PrimaryGroup.Checked = False Then
                Try
                    ' The header row is searched for an exact, case-insensitive match, and that
                    ' column is deleted. The cell address passes through REMOVEALPHA, and the
                    ' result is used as "col:col". Whole-cell matching keeps "LN_PrimaryGroup"
                    ' from matching "CorrLN_PrimaryGroup". If the header is absent, Find returns
                    ' Nothing, Select throws, and nothing is deleted.
                    Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select
                    Globals.ThisAddIn.Application.Selection.Find(What:="CorrLN_PrimaryGroup", After:=Globals.ThisAddIn.Application.ActiveCell _
                                                                , LookIn:=XlFindLookIn.xlFormulas, LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows _
                                                                , SearchDirection:=XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select
                    Dim G_Col As String = Globals.ThisAddIn.Application.Selection.Address

                    G_Col = REMOVEALPHA(G_Col)
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(G_Col & ":" & G_Col & "").Delete
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception

                End Try

                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select
                    Globals.ThisAddIn.Application.Selection.Find(What:="LN_PrimaryGroup", After:=Globals.ThisAddIn.Application.ActiveCell _
                                                                , LookIn:=XlFindLookIn.xlFormulas, LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows _
                                                                , SearchDirection:=XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select
                    Dim G_Col As String = Globals.ThisAddIn.Application.Selection.Address

                    G_Col = REMOVEALPHA(G_Col)
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(G_Col & ":" & G_Col & "").Delete
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception
                End Try
            End If

            If Chk_Parent.Checked = False Then
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select
                    ' The same search-and-delete runs for the two Parent headers when Chk_Parent
                    ' is unchecked. Each search sits in its own Try, so a missing header does not
                    ' stop the other search.
                    Globals.ThisAddIn.Application.Selection.Find(What:="CorrLN_Parent", After:=Globals.ThisAddIn.Application.ActiveCell _
                                                                , LookIn:=XlFindLookIn.xlFormulas, LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows _
                                                                , SearchDirection:=XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select
                    Dim G_Col As String = Globals.ThisAddIn.Application.Selection.Address

                    G_Col = REMOVEALPHA(G_Col)
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(G_Col & ":" & G_Col & "").Delete
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception
                End Try

                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select
                    Globals.ThisAddIn.Application.Selection.Find(What:="LN_Parent", After:=Globals.ThisAddIn.Application.ActiveCell _
                                                                , LookIn:=XlFindLookIn.xlFormulas, LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows _
                                                                , SearchDirection:=XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select
                    Dim G_Col As String = Globals.ThisAddIn.Application.Selection.Address

                    G_Col = REMOVEALPHA(G_Col)
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(G_Col & ":" & G_Col & "").Delete
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception
                End Try
            End If
            ''Filtering for Records to avoid Cash Transfer or Opening Balance
            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                ' AutoFilter on the region around A1 adds filter buttons to the header row.
                Globals.ThisAddIn.Application.Selection.AutoFilter()

            Catch ex As Exception

            End Try
            '' Need to delete for every extraction
            Try
                ' The file that the fallback parse loads from is removed here, but only when this
                ' export branch runs.
                If System.IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\" & "test_Db.XML") Then
                    System.IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\" & "test_Db.XML")
                End If
            Catch ex As Exception
            End Try


        End If

    End Sub
End Class
