' Builds a worksheet of GST entries for a list of ledgers by asking Tally for each ledger's
' vouchers over one April-to-March year. For each ledger, the name is escaped for XML and a
' request is sent through Response_TallyRequest. The reply text is then cleaned and parsed into
' parallel lists of dates, counter ledgers, types, numbers and amounts. Only entries whose counter
' ledger name contains "gst" become rows in DGV_LedVch_Summary, which collects rows from all
' ledgers. After the loop the grid is copied through the clipboard onto a new sheet, which is then
' formatted, sorted and trimmed of group columns, or given a single "No Records Found" cell when
' no row was added. State passes between this method and its helpers through form fields such as
' Ledger, RequestXML, Validation and NoRecord_All.
Imports System.Xml
Imports System.IO.StringReader
Imports WINCER_PF
Imports System.IO
Imports CustDialogBox
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.VisualBasic.Logging
Imports Microsoft.VisualStudio.Tools.Applications.Runtime
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Data.OleDb
Imports System.Text.RegularExpressions.Regex


Partial Public Class Frm_Audit_Compliances
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The method takes no arguments and returns nothing. It reads the ledger list, the year bounds
    ''' and the option controls from the form, and writes its results to the grid, the active
    ''' workbook, NoRecord_All and Validation.
    ''' </summary>
    Private Sub ListOfLedgersDetails4LedgersWithGST4Income()
        ' Screen updating is turned off for the whole run, and in this method it is set back to
        ' True only inside the request-failure Catch.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' The grid is cleared once, before the loop, so rows from every ledger collect in one grid
        ' and one sheet.
        DGV_LedVch_Summary.Rows.Clear()
        ' Setting DataSource to Nothing leaves the grid unbound, which Rows.Add in the loop needs,
        ' since rows cannot be added this way to a data-bound grid.
        DGV_LedVch_Summary.DataSource = Nothing

        StartProgressBar1()

        Dim Str_XMLResponse As String = Nothing
        ' RequestXML is reset so that no request text from an earlier run carries into the first
        ' ledger.
        RequestXML = Nothing


        ' Ledger is a field, not a loop variable, so after the loop it still holds the last
        ' ledger's name as changed inside this loop.
        For Each LedName As Object In Ary_LedgersUnderExpenseVouchers
            ' LedName keeps the name as stored and is what the grid's ledger column receives,
            ' while Ledger becomes the escaped copy used in the request.
            Ledger = LedName.ToString

            ' Each check below runs in turn, so every listed character found is replaced. The name
            ' is spliced into the request XML as text, with "&", "<" and ">" escaped.
            If Ledger.Contains("&") Then
                Try

                    ' The ampersand is escaped before "<", ">" and the numeric references are
                    ' added, so the "&" those later replacements bring in is not escaped a second
                    ' time. For example, "R&D <Exp>" becomes "R&amp;D &lt;Exp&gt;".
                    Ledger = Ledger.Replace("&", "&amp;")
                Catch ex As Exception

                End Try
            End If
            Ledger = Ledger.Replace("<", "&lt;").Replace(">", "&gt;")
            If Ledger.Contains("""") Then
                Try

                    ' Double quotes are removed, not escaped, so the name sent in the request
                    ' differs from the stored name.
                    Ledger = Ledger.Replace("""", "")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("Â") Then
                Try

                    ' Each accented letter becomes its numeric character reference, for example
                    ' "Â" becomes "&#194;". The branch at 306 keys on that same reference.
                    Ledger = Ledger.Replace("Â", "&#194;")
                Catch ex As Exception

                End Try
            End If
            ' Each letter check is independent of the others, so a name holding both "Ĉ" and "ĉ"
            ' has both replaced, each with its own reference.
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
            ' The lower-case letters follow, each mapped to a reference distinct from its
            ' upper-case form, for example "â" to "&#226;" against "Â" to "&#194;".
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
            ' SelectedLedgerName takes the escaped form, the same text that is placed inside
            ' LEDGERNAME in the request.
            SelectedLedgerName = Ledger

            Try
                ' One of the two options has to be checked for a new request to be built. With
                ' neither checked, RequestXML keeps the text it already held, which is Nothing for
                ' the first ledger.
                If Rb_TallyGateway.Checked = True Then
                    ' The request covers one April-to-March year. With gReMinVal = N and gReMaxVal
                    ' = N + 1, it runs from 01/04/N to 31/03/N+1.
                    RequestXML = "<ENVELOPE>" & _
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
                    "<REPORT NAME=""Ledger Vouchers"" ISMODIFY=""Yes"">" & _
                        "<ADD> SET:ExplodeVNum :""Yes""</ADD>" & _
                        "<ADD> SET: ExplodeFlag :""No""</ADD>" & _
                        "<ADD> SET: SVFROMDATE :""01/04/" & gReMinVal & """</ADD>" & _
                        "<ADD> SET: SVTODATE :""31/03/" & gReMaxVal & """</ADD>" & _
                        "<ADD> SET:ExplodeNarrFlag :""No""</ADD>" & _
                    "</REPORT>" & _
                 "</TDLMESSAGE>" & _
            "</TDL>" & _
          "</DESC>" & _
    "</BODY>" & _
"</ENVELOPE>"
                ElseIf Rb_Custom.Checked = True Then
                    ' This request is built exactly like the one above, so any change to one must
                    ' be made to both.
                    RequestXML = "<ENVELOPE>" & _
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
                   "<REPORT NAME=""Ledger Vouchers"" ISMODIFY=""Yes"">" & _
                       "<ADD> SET:ExplodeVNum :""Yes""</ADD>" & _
                       "<ADD> SET: ExplodeFlag :""No""</ADD>" & _
                       "<ADD> SET: SVFROMDATE :""01/04/" & gReMinVal & """</ADD>" & _
                       "<ADD> SET: SVTODATE :""31/03/" & gReMaxVal & """</ADD>" & _
                       "<ADD> SET:ExplodeNarrFlag :""No""</ADD>" & _
                   "</REPORT>" & _
                "</TDLMESSAGE>" & _
           "</TDL>" & _
         "</DESC>" & _
   "</BODY>" & _
"</ENVELOPE>"
                End If
                ' The reply is cleared first, so a call that throws cannot leave the previous
                ' ledger's reply in place for the Catch path.
                Str_XMLResponse = Nothing

                ' RequestXML is a field rather than an argument, so it is set before this call.
                Str_XMLResponse = Response_TallyRequest()


                If Ledger.Contains("&#194;") Then

                    Try
                        ' The Try blocks in these branches swallow a Nothing reply, so it reaches
                        ' the empty-envelope test below and throws there into the outer Catch, as
                        ' it also does in the unguarded Replace of the final Else.
                        Str_XMLResponse = Str_XMLResponse.Replace("?", "Â")
                    Catch ex As Exception

                    End Try

                    Try
                        ' The second pass does the same for the Unicode replacement character, so
                        ' either symbol in the reply becomes the letter found in the name.
                        Str_XMLResponse = Str_XMLResponse.Replace("�", "Â")
                    Catch ex As Exception

                    End Try

                ElseIf Ledger.Contains("&#264;") Then

                    Try
                        Str_XMLResponse = Str_XMLResponse.Replace("?", "Ĉ")
                    Catch ex As Exception

                    End Try

                    Try
                        Str_XMLResponse = Str_XMLResponse.Replace("�", "Ĉ")
                    Catch ex As Exception

                    End Try

                ElseIf Ledger.Contains("&#202;") Then

                    Try
                        Str_XMLResponse = Str_XMLResponse.Replace("?", "Ê")
                    Catch ex As Exception

                    End Try

                    Try
                        Str_XMLResponse = Str_XMLResponse.Replace("�", "Ê")
                    Catch ex As Exception

                    End Try



                ElseIf Ledger.Contains("&#284;") Then

                    Try
                        Str_XMLResponse = Str_XMLResponse.Replace("?", "Ĝ")
                    Catch ex As Exception

                    End Try

                    Try
                        Str_XMLResponse = Str_XMLResponse.Replace("�", "Ĝ")
                    Catch ex As Exception

                    End Try

                ElseIf Ledger.Contains("&#292;") Then

                    Try
                        Str_XMLResponse = Str_XMLResponse.Replace("?", "Ĥ")
                    Catch ex As Exception

                    End Try

                    Try
                        Str_XMLResponse = Str_XMLResponse.Replace("�", "Ĥ")
                    Catch ex As Exception

                    End Try

                ElseIf Ledger.Contains("&#206;") Then

                    Try
                        Str_XMLResponse = Str_XMLResponse.Replace("?", "Î")
                    Catch ex As Exception

                    End Try

                    Try
                        Str_XMLResponse = Str_XMLResponse.Replace("�", "Î")
                    Catch ex As Exception

                    End Try

                ElseIf Ledger.Contains("&#308;") Then

                    Try
                        Str_XMLResponse = Str_XMLResponse.Replace("?", "Ĵ")
                    Catch ex As Exception

                    End Try

                    Try
                        Str_XMLResponse = Str_XMLResponse.Replace("�", "Ĵ")
                    Catch ex As Exception

                    End Try

                ElseIf Ledger.Contains("&#212;") Then

                    Try
                        Str_XMLResponse = Str_XMLResponse.Replace("?", "Ô")
                    Catch ex As Exception

                    End Try

                    Try
                        Str_XMLResponse = Str_XMLResponse.Replace("�", "Ô")
                    Catch ex As Exception

                    End Try

                ElseIf Ledger.Contains("&#348;") Then

                    Try
                        Str_XMLResponse = Str_XMLResponse.Replace("?", "Ŝ")
                    Catch ex As Exception

                    End Try

                    Try
                        Str_XMLResponse = Str_XMLResponse.Replace("�", "Ŝ")
                    Catch ex As Exception

                    End Try

                ElseIf Ledger.Contains("&#219;") Then

                    Try
                        Str_XMLResponse = Str_XMLResponse.Replace("?", "Û")
                    Catch ex As Exception

                    End Try

                    Try
                        Str_XMLResponse = Str_XMLResponse.Replace("�", "Û")
                    Catch ex As Exception

                    End Try

                ElseIf Ledger.Contains("&#372;") Then

                    Try
                        Str_XMLResponse = Str_XMLResponse.Replace("?", "Ŵ")
                    Catch ex As Exception

                    End Try

                    Try
                        Str_XMLResponse = Str_XMLResponse.Replace("�", "Ŵ")
                    Catch ex As Exception

                    End Try

                ElseIf Ledger.Contains("&#374;") Then

                    Try
                        Str_XMLResponse = Str_XMLResponse.Replace("?", "Ŷ")
                    Catch ex As Exception

                    End Try

                    Try
                        Str_XMLResponse = Str_XMLResponse.Replace("�", "Ŷ")
                    Catch ex As Exception

                    End Try

                ElseIf Ledger.Contains("&#7824;") Then

                    Try
                        Str_XMLResponse = Str_XMLResponse.Replace("?", "Ẑ")
                    Catch ex As Exception

                    End Try

                    Try
                        Str_XMLResponse = Str_XMLResponse.Replace("�", "Ẑ")
                    Catch ex As Exception

                    End Try

                ElseIf Ledger.Contains("&#226;") Then

                    ' The lower-case branches use the same two-pass replacement as the upper-case
                    ' ones above.
                    Try
                        Str_XMLResponse = Str_XMLResponse.Replace("?", "â")
                    Catch ex As Exception

                    End Try

                    Try
                        Str_XMLResponse = Str_XMLResponse.Replace("�", "â")
                    Catch ex As Exception

                    End Try

                ElseIf Ledger.Contains("&#265;") Then

                    Try
                        Str_XMLResponse = Str_XMLResponse.Replace("?", "ĉ")
                    Catch ex As Exception

                    End Try

                    Try
                        Str_XMLResponse = Str_XMLResponse.Replace("�", "ĉ")
                    Catch ex As Exception

                    End Try

                ElseIf Ledger.Contains("&#234;") Then

                    Try
                        Str_XMLResponse = Str_XMLResponse.Replace("?", "ê")
                    Catch ex As Exception

                    End Try

                    Try
                        Str_XMLResponse = Str_XMLResponse.Replace("�", "ê")
                    Catch ex As Exception

                    End Try

                ElseIf Ledger.Contains("&#285;") Then

                    Try
                        Str_XMLResponse = Str_XMLResponse.Replace("?", "ĝ")
                    Catch ex As Exception

                    End Try

                    Try
                        Str_XMLResponse = Str_XMLResponse.Replace("�", "ĝ")
                    Catch ex As Exception

                    End Try

                ElseIf Ledger.Contains("&#293;") Then

                    Try
                        Str_XMLResponse = Str_XMLResponse.Replace("?", "ĥ")
                    Catch ex As Exception

                    End Try

                    Try
                        Str_XMLResponse = Str_XMLResponse.Replace("�", "ĥ")
                    Catch ex As Exception

                    End Try

                ElseIf Ledger.Contains("&#238;") Then

                    Try
                        Str_XMLResponse = Str_XMLResponse.Replace("?", "î")
                    Catch ex As Exception

                    End Try

                    Try
                        Str_XMLResponse = Str_XMLResponse.Replace("�", "î")
                    Catch ex As Exception

                    End Try

                ElseIf Ledger.Contains("&#309;") Then

                    Try
                        Str_XMLResponse = Str_XMLResponse.Replace("?", "ĵ")
                    Catch ex As Exception

                    End Try

                    Try
                        Str_XMLResponse = Str_XMLResponse.Replace("�", "ĵ")
                    Catch ex As Exception

                    End Try

                ElseIf Ledger.Contains("&#244;") Then

                    Try
                        Str_XMLResponse = Str_XMLResponse.Replace("?", "ô")
                    Catch ex As Exception

                    End Try

                    Try
                        Str_XMLResponse = Str_XMLResponse.Replace("�", "ô")
                    Catch ex As Exception

                    End Try

                ElseIf Ledger.Contains("&#349;") Then

                    Try
                        Str_XMLResponse = Str_XMLResponse.Replace("?", "ŝ")
                    Catch ex As Exception

                    End Try

                    Try
                        Str_XMLResponse = Str_XMLResponse.Replace("�", "ŝ")
                    Catch ex As Exception

                    End Try

                ElseIf Ledger.Contains("&#251;") Then

                    Try
                        Str_XMLResponse = Str_XMLResponse.Replace("?", "û")
                    Catch ex As Exception

                    End Try

                    Try
                        Str_XMLResponse = Str_XMLResponse.Replace("�", "û")
                    Catch ex As Exception

                    End Try

                ElseIf Ledger.Contains("&#373;") Then

                    Try
                        Str_XMLResponse = Str_XMLResponse.Replace("?", "ŵ")
                    Catch ex As Exception

                    End Try

                    Try
                        Str_XMLResponse = Str_XMLResponse.Replace("�", "ŵ")
                    Catch ex As Exception

                    End Try

                ElseIf Ledger.Contains("&#375;") Then

                    Try
                        Str_XMLResponse = Str_XMLResponse.Replace("?", "ŷ")
                    Catch ex As Exception

                    End Try

                    Try
                        Str_XMLResponse = Str_XMLResponse.Replace("�", "ŷ")
                    Catch ex As Exception

                    End Try

                ElseIf Ledger.Contains("&#7825;") Then

                    Try
                        Str_XMLResponse = Str_XMLResponse.Replace("?", "ẑ")
                    Catch ex As Exception

                    End Try

                    Try
                        Str_XMLResponse = Str_XMLResponse.Replace("�", "ẑ")
                    Catch ex As Exception

                    End Try

                Else
                    ' A ledger name without one of the listed characters has every "?" dropped
                    ' from the whole response.
                    Str_XMLResponse = Str_XMLResponse.Replace("?", "")
                End If

                ' An empty envelope means no vouchers for this ledger. The ledger is skipped
                ' before any sheet work, and Validation is left at "Yes".
                If Str_XMLResponse.Contains("<ENVELOPE></ENVELOPE>") Then
                    ' Validation is a shared field, so after the loop it reflects only the last
                    ' ledger that got a reply.
                    Validation = "Yes"
                    Continue For
                Else
                    Validation = "No"
                    Try
                        ' Any failure in HttpReplace is ignored here, and the same call runs again
                        ' after this Try for every ledger that gets past it.
                        HttpReplace()
                    Catch ex As Exception
                    End Try

                End If

            Catch ex As Exception
                ' The message is shown for each ledger whose request step throws, and the loop
                ' skips that ledger and goes on to the next one.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True

                ' The message box is modal, so the loop waits for the user before moving on to the
                ' next ledger.
                MessageBox.Show("No response received from Tally", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

                EndProgressBar()
                Continue For
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            Dim Str_test As String = Nothing
            Str_test = RTxt_XML.Text
            Str_test = Str_XMLResponse

            ' The reply sits on the clipboard from here until the Clear further down, replacing
            ' whatever the user had copied.
            Clipboard.SetText(Str_test)
            ' A sheet is added after the active one and deleted at 763 in the same pass, so the
            ' workbook's sheet count does not change.
            Dim ws = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Try

                Try
                    ' Each CR LF pair becomes two spaces. For example, "a" CR LF "b" becomes "a
                    ' b", which sets the space counts that the narration match below relies on.
                    Str_test = Str_test.Replace(vbCr, " ")
                Catch ex As Exception

                End Try

                Try
                    Str_test = Str_test.Replace(vbLf, " ")
                Catch ex As Exception

                End Try


                ' Empty date elements are removed so they do not become DSPVCHDATE nodes. The date
                ' count sets how many rows are read for this ledger.
                If Str_test.Contains("<DSPVCHDATE></DSPVCHDATE>") Then
                    Str_test = Str_test.Replace("<DSPVCHDATE></DSPVCHDATE>", "")
                End If

                If Str_test.Contains("</DSPVCHCRAMT>") Then
                    ' An empty narration element is placed after every credit amount. The next
                    ' step removes it again where a real narration already follows, so each entry
                    ' ends with one narration element.
                    Str_test = Str_test.Replace("</DSPVCHCRAMT>", "</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>")
                End If

                ' The match depends on the exact run of six spaces left between the tags once CR
                ' and LF became spaces above.
                If Str_test.Contains("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>") Then
                    ' For example, "</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>
                    ' <VCHLEDNARREXPLOSION>Note" shrinks back to "</DSPVCHCRAMT>
                    ' <VCHLEDNARREXPLOSION>Note", while a credit amount with no narration after it
                    ' keeps the added empty pair.
                    Str_test = Str_test.Replace("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>", "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>")
                End If


            Catch ex As Exception

            End Try
            '-----------------
            Str_XMLResponse = Str_test


            Try
                ' Every double quote in the response is removed, not only those in field text.
                Str_XMLResponse = Str_XMLResponse.Replace("""", "").Trim
            Catch ex As Exception

            End Try


            '-------------------


            Try
                Clipboard.Clear()
            Catch ex As Exception

            End Try
            Try

                ' With alerts off, Excel deletes the sheet without asking for confirmation.
                Globals.ThisAddIn.Application.DisplayAlerts = False


                ' Worksheets.Add made the new sheet active, so ActiveSheet here is the sheet added
                ' above.
                Globals.ThisAddIn.Application.ActiveSheet.Delete()
            Catch ex As Exception

            End Try


            EndProgressBar()

            ' The message uses the escaped name, so a ledger "R&D" is shown as "R&amp;D".
            processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")


            ' In Visual Basic a String compared with Nothing is also equal to "", so an empty
            ' response skips the regex as well.
            If Str_XMLResponse = Nothing Then
                ' An empty reply skips the regex, but it still fails to parse below and so takes
                ' the fallback file path.
                EndProgressBar()
            Else
                Try
                    Dim inputString = Str_XMLResponse

                    ' Encoded line breaks and &quot; are stripped before parsing, so field text
                    ' carries no line breaks or quote entities.
                    Dim rgx As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)

                    ' For example, "A&#13;&#10;B&quot;" becomes "AB".
                    Str_XMLResponse = rgx.Replace(inputString, "")


                Catch ex As Exception

                End Try

            End If

            Try
                ' Control character 5 is not allowed in XML 1.0, and XmlDocument.Load rejects it.
                Str_XMLResponse = Str_XMLResponse.Replace(Chr(5), " ")
            Catch xc As Exception

            End Try

            Dim doc As XmlDocument
            Dim nodes As XmlNodeList
            Try

                doc = New XmlDocument
                Try
                    ' A StringReader lets the reply text be parsed directly from memory, without
                    ' writing a file first.
                    doc.Load(New StringReader(Str_XMLResponse))

                Catch ex As Exception
                    ' When the text does not parse, GetNewXMLFile is given the response and the
                    ' fixed file test_Db.XML is loaded instead. That file is deleted at 1244, on
                    ' the path with rows only.
                    GetNewXMLFile(Str_XMLResponse)
                    ' If this load fails as well, the exception leaves through the outer Catch,
                    ' and the ledger is recorded in NoRecord_All.
                    doc.Load(pfFolderPath & "\WINCER\T_CAAT\" & "test_Db.XML")
                End Try

                Try
                    Str_XMLResponse = Str_XMLResponse.Replace("&amp:", "&")
                Catch ex As Exception

                End Try

                ' The absolute path matches only a root element named ENVELOPE. Any other root
                ' gives an empty list and no rows for this ledger.
                nodes = doc.DocumentElement.SelectNodes("/ENVELOPE")

                Dim Str_Vch_Date As String = Nothing
                ' These lists are created anew for each ledger. An entry in one list belongs with
                ' the entry at the same index in the others.
                Dim List_Vch_Date As New ArrayList
                Dim Str_Vch_LedgerName As String = Nothing
                Dim List_Vch_LedgerName As New ArrayList
                Dim Str_Vch_Type As String = Nothing
                Dim List_Vch_Type As New ArrayList
                Dim Str_Vch_Num As String = Nothing
                Dim List_Vch_Num As New ArrayList
                Dim Str_Vch_DrAmt As String = Nothing
                Dim List_Vch_DrAmt As New ArrayList
                Dim Str_Vch_CrAmt As String = Nothing
                Dim List_Vch_CrAmt As New ArrayList

                For Each node As XmlNode In nodes
                    Dim n As Integer = 0


                    ' SelectNodes with a bare name matches only direct children of ENVELOPE, in
                    ' document order, so the reply must list the voucher fields flat under the
                    ' root.
                    Dim nodelist_Vch_Date As XmlNodeList = node.SelectNodes("DSPVCHDATE")
                    For Each node0 As XmlNode In nodelist_Vch_Date
                        Try
                            Str_Vch_Date = node0.InnerText
                            ' The date is stored as the text CDate('X'), so X becomes CDate('X').
                            ' The wrapper is stripped from column A at 1073 and 1077, and the two
                            ' must stay in step.
                            Str_Vch_Date = "CDate('" & Str_Vch_Date & "')"
                            List_Vch_Date.Add(Str_Vch_Date)

                        Catch ex As Exception

                        End Try

                    Next

                    Dim nodelist_Vch_Lednames As XmlNodeList = node.SelectNodes("DSPVCHLEDACCOUNT")
                    For Each node2 As XmlNode In nodelist_Vch_Lednames
                        Try
                            Str_Vch_LedgerName = node2.InnerText
                            List_Vch_LedgerName.Add(Str_Vch_LedgerName)
                        Catch ex As Exception

                        End Try

                    Next

                    Dim nodelist_Vch_Type As XmlNodeList = node.SelectNodes("DSPVCHTYPE")
                    For Each node1 As XmlNode In nodelist_Vch_Type
                        Try
                            If node1.InnerText <> "" Then
                                Str_Vch_Type = node1.InnerText
                            Else
                                ' An empty voucher type becomes "-", so the row is not removed by
                                ' the blank-cell delete on column D at 1125.
                                Str_Vch_Type = "-"
                            End If
                            List_Vch_Type.Add(Str_Vch_Type)

                        Catch ex As Exception

                        End Try

                    Next

                    Dim nodelist_Vch_Num As XmlNodeList = node.SelectNodes("DSPEXPLVCHNUMBER")
                    For Each node3 As XmlNode In nodelist_Vch_Num
                        Try
                            If node3.InnerText <> "" Then
                                Str_Vch_Num = node3.InnerText
                                ' The first six characters are dropped, then the trimmed text
                                ' loses its last character. For example, 10 characters
                                ' "abcdefghij" become "ghij" and then "ghi". Text under seven
                                ' characters throws here and adds "-" to List_Vch_Num, so later
                                ' numbers keep their rows.
                                Str_Vch_Num = Str_Vch_Num.Remove(0, 6)
                                Str_Vch_Num = Str_Vch_Num.Trim.Remove(Str_Vch_Num.Trim.Length - 1)
                            Else
                                Str_Vch_Num = "-"
                            End If
                            List_Vch_Num.Add(Str_Vch_Num)

                        Catch ex As Exception
                            List_Vch_Num.Add("-")
                        End Try

                    Next

                    Dim nodelist_Vch_DrAmt As XmlNodeList = node.SelectNodes("DSPVCHDRAMT")
                    For Each node4 As XmlNode In nodelist_Vch_DrAmt
                        Try
                            Str_Vch_DrAmt = node4.InnerText
                            ' Minus signs are removed from debit amounts only. Credit amounts are
                            ' kept as received.
                            Str_Vch_DrAmt = Str_Vch_DrAmt.Replace("-", "")
                            List_Vch_DrAmt.Add(Str_Vch_DrAmt)
                        Catch ex As Exception

                        End Try

                    Next

                    Dim nodelist_Vch_CrAmt As XmlNodeList = node.SelectNodes("DSPVCHCRAMT")
                    For Each node5 As XmlNode In nodelist_Vch_CrAmt
                        Try
                            Str_Vch_CrAmt = node5.InnerText
                            List_Vch_CrAmt.Add(Str_Vch_CrAmt)
                        Catch ex As Exception

                        End Try

                    Next
                    '-------- GST LEDGERS ONLY

                    For x = 0 To nodelist_Vch_Date.Count - 1
                        ' Only entries whose counter ledger name contains "gst" in any case are
                        ' kept. For example, "Output GST" passes and "Sales" is skipped.
                        Dim GSTLed As String = LCase(List_Vch_LedgerName(x).ToString)
                        ' When the ledger-account list is shorter than the date list, the lookup
                        ' just above throws outside any inner Try, and the outer Catch records
                        ' this ledger.
                        If GSTLed.Contains("gst") Then
                        Else
                            Continue For
                        End If

                        ' A row is added only after the GST test, so the grid holds GST entries
                        ' alone and its RowCount counts only them.
                        DGV_LedVch_Summary.Rows.Add()

                        Try
                            ' Each cell has its own Try, so a list shorter than the date list
                            ' leaves that one cell empty while the row and its other cells are
                            ' kept.
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(0).Value = List_Vch_Date(x)
                        Catch ex As Exception

                        End Try
                        Try
                            ' The cell takes the ledger's own name, not the escaped form sent in
                            ' the request.
                            Ledger = Ledger.Replace("&amp;", "&")
                            ' LedName still has any double quotes that were removed from the name
                            ' sent in the request.
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(1).Value = LedName.ToString ' LedgerName
                        Catch ex As Exception

                        End Try

                        Try
                            ' Column C takes the counter ledger at the same index as the date,
                            ' which is the name the GST test checked.
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(2).Value = List_Vch_LedgerName(x)
                        Catch ex As Exception
                        End Try
                        Try
                            ' A type list shorter than the date list leaves this cell empty, and
                            ' the later delete of rows blank in column D then removes that row.
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(3).Value = List_Vch_Type(x)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(4).Value = List_Vch_Num(x)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(5).Value = List_Vch_DrAmt(x)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(6).Value = List_Vch_CrAmt(x)
                        Catch ex As Exception

                        End Try

                    Next

                Next node

            Catch ex As Exception
                ' Ledgers whose parsing or row building threw are collected here, and rows already
                ' added for them stay in the grid.
                NoRecord_All.Add(Ledger)
                EndProgressBar()
            End Try
            '------------------------
        Next LedName

        ' For an Integer, Nothing compares as 0, so this is the empty-grid test.
        If DGV_LedVch_Summary.RowCount = Nothing Then
            EndProgressBar()
            ' Worksheets.Add activates the new sheet, so the ActiveSheet calls that follow write
            ' to it.
            Dim ws = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

            Try
                ' Excel rejects sheet names over 31 characters or already in use. The Try then
                ' leaves Excel's default name in place.
                SheetFileName = ListOfSheetNames(GFName)
                Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
            Catch

            End Try

            ' A1 is selected so that ActiveCell is the cell that receives the message.
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' FormulaR1C1 given text with no leading "=" stores it as a plain value.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.Selection.Font.Bold = True
            Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
        Else
            ' Validation is reset here, so the "Yes" test at 1066 only sees this value.
            Validation = "No"
            Dim ws = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Try
                SheetFileName = ListOfSheetNames(GFName)
                Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
            Catch ex As Exception

            End Try
            Try
                Delimiters()
            Catch ex As Exception

            End Try
            Dim l As Integer = Nothing

            For l = 0 To DGV_LedVch_Summary.Columns.Count - 1
                ' Grid column l goes to sheet column l + 1, so grid column 0 heads column A.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, l + 1) = DGV_LedVch_Summary.Columns(l).HeaderText.ToString ' Header
            Next

            Dim EXLSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            ' PasteSheet is a second reference to the same sheet object as EXLSheet.
            Dim PasteSheet As Object = EXLSheet

            ' Range with a Missing second argument is just A1, so this bolds the whole header row.
            PasteSheet.Range("A1", misValue).EntireRow.Font.Bold = True

            ' Headers are written to row 1 separately at 1007, so the copied text must leave them
            ' out.
            DGV_LedVch_Summary.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            ' Select all of the cells in DGV_LedVch_Summary.
            DGV_LedVch_Summary.SelectAll()
            ' The copied text is tab-separated by column and line-separated by row. Pasting it
            ' into a range of the grid's size keeps the cells aligned.
            Dim dataString As String = _
                TryCast(DGV_LedVch_Summary.GetClipboardContent().GetData(DataFormats.UnicodeText), String)

            ' Place the selected cells on the Clipboard.
            Clipboard.SetText(dataString, TextDataFormat.UnicodeText)

            ' Paste the data into the sheet.

            PasteSheet.Range("A2:" & ConvertToLetter(DGV_LedVch_Summary.ColumnCount) & DGV_LedVch_Summary.RowCount + 1, misValue).Select()


            ' Paste with no destination uses the current selection, so the Select above decides
            ' where the rows land. For a grid of 7 columns and 120 rows, they fill rows 2 through
            ' 121.
            PasteSheet.Paste()


            ' The grid's copied text is cleared from the clipboard once it is on the sheet.
            Clipboard.Clear()
            PasteSheet = Nothing
            releaseObject1(EXLSheet)

            '----------------------------

            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            ' Everything is aligned top-left here, and the header row and the data columns are
            ' realigned further down.
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
            '----------

            ' Freeze panes at row 2
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select
            ' With row 2 selected, freezing panes keeps row 1 fixed.
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
            ' Row 1 is centred here, but the later row alignment sets it back to left.
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

            'wrap text '''''''''''''''''''''''''''''''''''''''''''''
            For y As Object = 0 To ((Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count) - 1)
                ' Each used column is selected in turn so that its width can be read and changed
                ' through Selection.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, y + 1).entirecolumn.select
                ' Columns wider than 80 are capped at 80 and wrapped instead.
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, y + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, y + 1).select
            Next

            FreezeHeaderRow()
            If DGV_LedVch_Summary.RowCount = Nothing Or Validation = "Yes" Then
                Exit Sub
            Else

                Globals.ThisAddIn.Application.DisplayAlerts = False

                Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
                ' Only column A is searched, so the wrapper is removed from the dates alone. Other
                ' columns keep any matching text.
                Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder _
                                                        :=XlSearchOrder.xlByRows, MatchCase:=False, _
                                                        SearchFormat:=False, ReplaceFormat:=False)

                ' The two passes strip the wrapper in halves: "CDate('X')" becomes "X')" after the
                ' first pass and "X" after this one.
                Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder _
                                                        :=XlSearchOrder.xlByRows, MatchCase:=False, _
                                                        SearchFormat:=False, ReplaceFormat:=False)

                Try
                    HormoniseColName()
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select
                    ' Selecting A2 and then its entire column right-aligns all of column A, header
                    ' included. The header row is set back to left further down.
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                    ' The grid's seven columns map to A to G: date, ledger, counter ledger, type,
                    ' number, debit, credit. A is right-aligned, B to D left, and E to G right.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B2:D2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft

                    Globals.ThisAddIn.Application.ActiveSheet.Range("E2:G2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Catch ex As Exception
                End Try


                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").EntireColumn.Select()
                    ' Columns F and G hold the debit and credit amounts.
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception

                End Try

                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                    ' This runs after the column alignments, so the header row ends up
                    ' left-aligned whatever its column's setting.
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                Catch ex As Exception

                End Try
                Try

                    ' SpecialCells throws when column D has no blank cells, and the Try absorbs
                    ' that case.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("D").SpecialCells(XlCellType.xlCellTypeBlanks).EntireRow.Delete()
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Catch ex As Exception

                End Try
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    ' The sort is set on the sheet named LedgerName1, but the keys and range come
                    ' from Application.Range, which reads the active sheet. LedgerName1 has to
                    ' name the active sheet. The keys are column A (date), D (type) and E
                    ' (number).
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Clear
                    ' The keys apply in the order they are added: date first, then type, then
                    ' number within equal dates and types.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("A2:A1048576"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption _
       :=XlSortDataOption.xlSortNormal)
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("D2:D1048576"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption _
       :=XlSortDataOption.xlSortNormal)
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("E2:E1048576"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption _
       :=XlSortDataOption.xlSortNormal)
                    With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort
                        ' SetRange covers the whole sheet, and Header set to xlYes keeps row 1 in
                        ' place while the data rows move.
                        .SetRange(Globals.ThisAddIn.Application.Range("A1:XFD1048576"))
                        .Header = XlYesNoGuess.xlYes
                        .MatchCase = False
                        .Orientation = Constants.xlBoth
                        .SortMethod = XlSortMethod.xlPinYin
                        .Apply()
                    End With
                Catch ex As Exception

                End Try
                '--

                ' Deleting parent & prim_group columns
                Try
                    If Chk_Parent.Checked = True Or Chk_PrimaryGroup.Checked = True Then

                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        Globals.ThisAddIn.Application.ScreenUpdating = False
                        ' ActShtName is set just before AddingParentAndPrimaryGroup runs.
                        ActShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                        ' AddingParentAndPrimaryGroup runs when either box is checked, and the
                        ' blocks below then delete the group columns of any box left unchecked.
                        AddingParentAndPrimaryGroup()
                    End If
                Catch ex As Exception

                End Try


                ' With this box unchecked, any CorrLN_PrimaryGroup and LN_PrimaryGroup header
                ' columns are removed. Each removal sits in its own Try, so a missing header does
                ' not stop the other removal.
                If Not Chk_PrimaryGroup.Checked = True Then
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select

                        ' xlWhole matching keeps "LN_PrimaryGroup" from matching
                        ' "CorrLN_PrimaryGroup". When a header is missing, Find returns Nothing,
                        ' Select throws, and no column is deleted.
                        Globals.ThisAddIn.Application.Selection.Find(What:="CorrLN_PrimaryGroup", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas _
                     , LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows _
                     , SearchDirection:=XlSearchDirection.xlNext, MatchCase:=False _
                     , SearchFormat:=False).Select

                        ' Selection.Address is the absolute address of the header cell that Find
                        ' selected.
                        Dim AdrsX As String = Globals.ThisAddIn.Application.Selection.Address
                        ' The result is used as a column letter in Columns(x:x), so it must hold
                        ' only the column part of the address.
                        AdrsX = REMOVEALPHA(AdrsX)
                        ' Deleting the whole column shifts every column to its right one place to
                        ' the left.
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(AdrsX & ":" & AdrsX & "").Delete()

                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Catch ex As Exception

                    End Try

                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select

                        ' This runs after the Corr column is gone, so the search starts again from
                        ' row 1 of the shifted layout.
                        Globals.ThisAddIn.Application.Selection.Find(What:="LN_PrimaryGroup", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas _
                     , LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows _
                     , SearchDirection:=XlSearchDirection.xlNext, MatchCase:=False _
                     , SearchFormat:=False).Select

                        Dim AdrsX As String = Globals.ThisAddIn.Application.Selection.Address
                        AdrsX = REMOVEALPHA(AdrsX)
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(AdrsX & ":" & AdrsX & "").Delete()

                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Catch ex As Exception

                    End Try
                End If

                ' The same two-step delete runs for the parent columns when that box is unchecked,
                ' again removing the Corr column first.
                If Not Chk_Parent.Checked = True Then
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select

                        Globals.ThisAddIn.Application.Selection.Find(What:="CorrLN_Parent", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas _
                     , LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows _
                     , SearchDirection:=XlSearchDirection.xlNext, MatchCase:=False _
                     , SearchFormat:=False).Select

                        Dim AdrsX As String = Globals.ThisAddIn.Application.Selection.Address
                        AdrsX = REMOVEALPHA(AdrsX)
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(AdrsX & ":" & AdrsX & "").Delete()

                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Catch ex As Exception

                    End Try
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select

                        Globals.ThisAddIn.Application.Selection.Find(What:="LN_Parent", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas _
                     , LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows _
                     , SearchDirection:=XlSearchDirection.xlNext, MatchCase:=False _
                     , SearchFormat:=False).Select

                        Dim AdrsX As String = Globals.ThisAddIn.Application.Selection.Address
                        AdrsX = REMOVEALPHA(AdrsX)
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(AdrsX & ":" & AdrsX & "").Delete()

                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Catch ex As Exception

                    End Try
                End If

                Try
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    ' AutoFilter with no arguments toggles the filter on the region around A1.
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                Catch ex As Exception

                End Try
                Try
                    ' File.Exists limits the delete to runs where the file is present.
                    If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & "test_Db.XML") Then
                        System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\" & "test_Db.XML")
                    End If
                Catch ex As Exception

                End Try

            End If

        End If

    End Sub


End Class
