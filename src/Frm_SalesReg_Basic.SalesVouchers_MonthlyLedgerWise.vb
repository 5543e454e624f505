' Builds one month's sales register in the active Excel workbook for every ledger ticked in
' Chk_SelectLedger1. For each ledger it puts an XML export envelope, bounded by Month_StartDate
' and Month_EndDate, into RequestXML, takes the reply from Response_TallyRequest, repairs its
' text, and parses the VOUCHER nodes. It adds one DGV_DisplayExt row per ledger entry of each
' voucher whose type name contains "sale". When a group column is ticked, parent and primary group
' are then looked up over ODBC by ledger name. Finally the grid is cleaned to plain numbers,
' pasted through the clipboard into a new sheet named from GFName, then formatted, sorted and
' trimmed.
Imports Microsoft.Office.Interop
Imports System.IO
Imports System.Net.Mail
Imports System.Text.RegularExpressions
Imports System.Xml
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports System.Runtime.InteropServices
Imports PRISAREX_PF

Partial Public Class Frm_SalesReg_Basic
    Inherits System.Windows.Forms.Form

#Region "Method's"
    ''' <summary>
    ''' Runs the whole extraction for the current month in one pass: request and parse per ledger,
    ''' enrich, then write and format the sheet. It reads shared form state set elsewhere:
    ''' Month_StartDate, Month_EndDate, MonthName, the check boxes and the Rb_MW_Details or
    ''' Rb_MW_Summary choice. It writes Ledger, RequestXML, GFName and Ary_SelectedMonthNames. Rows
    ''' from every ticked ledger accumulate in the same grid, so all of them land on a single sheet.
    ''' </summary>
    Private Sub SalesVouchers_MonthlyLedgerWise()
        ' StartProgressBar, processThread.Show and StartProgressBar1 start the progress displays.
        ' EndProgressBar is called before every exit below, including the early returns and the
        ' error path.
        StartProgressBar()
        processThread.Show("Extracting the Results...Please wait...")

        ' Screen updating and alerts stay off through the many select, paste and delete calls
        ' below; the error paths set them back on.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' The grid is unbound before its rows are cleared, because Rows.Clear is not allowed while
        ' a DataSource is set. Rows are then added one by one in unbound mode.
        DGV_DisplayExt.DataSource = Nothing
        DGV_DisplayExt.Rows.Clear()
        Try
            Dim Response As String = Nothing
            StartProgressBar1()
            RequestXML = Nothing
            ' Each checked item is processed in turn with its own request. The grid is cleared
            ' once before the loop, not once per ledger, so rows from all ticked ledgers add up. A
            ' voucher returned under two ticked ledgers is therefore listed once for each.
            For Each lItem In Chk_SelectLedger1.CheckedItems
                ' Ledger is a form-level field, so after the loop it holds the escaped name of the
                ' last ledger processed.
                Ledger = lItem.ToString()
                ' The ledger name goes inside CHILDOF between literal double quotes. "&" must
                ' become "&amp;" to keep the XML well formed, and double quotes are dropped so
                ' they cannot end the quoted name. Apostrophes are dropped too. Accented letters
                ' become decimal references to their Unicode code points: "Ôm" becomes "&#212;m"
                ' (U+00D4 = 212), and "Ẑ" becomes "&#7824;" (U+1E90). Each check below runs in
                ' turn, so every listed character present is replaced.
                If Ledger.Contains("&") Then
                    Try
                        ' The ampersand is escaped before any numeric reference is added. If it
                        ' ran later, it would also turn the "&" of "&#194;" into "&amp;#194;", and
                        ' the request would carry that literal text instead of the letter.
                        Ledger = Ledger.Replace("&", "&amp;")
                    Catch ex As Exception
                    End Try
                End If
                If Ledger.Contains("'") Then
                    Try
                        Ledger = Ledger.Replace("'", "")
                    Catch ex As Exception
                    End Try
                End If
                If Ledger.Contains(ControlChars.Quote) Then
                    Try
                        Ledger = Ledger.Replace(ControlChars.Quote, "")
                    Catch ex As Exception
                    End Try
                End If
                ' Only the 26 circumflex letters checked here get references; any other non-ASCII
                ' character, such as é, goes into the request unchanged.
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
                Try
                    ' RequestXML is a form-level field; it is set here and Response_TallyRequest
                    ' is then called with no arguments. The envelope asks for an export of a
                    ' collection named "Vouchers of Party", declared inline in the TDL section as
                    ' type VOUCHERS:LEDGER with CHILDOF set to the quoted ledger name, and fetches
                    ' the fields listed in FETCH. Both dates are wrapped in literal double quotes
                    ' inside their elements. Month_StartDate and Month_EndDate are inserted as
                    ' they are, so they must already be in the form the server accepts.
                    RequestXML = "<ENVELOPE>" &
                                  "<HEADER>" &
                                  "<VERSION>1</VERSION>" &
                                  "<TALLYREQUEST>Export</TALLYREQUEST>" &
                                                          "<TYPE>Collection</TYPE>" &
                                                          "<ID>Vouchers of Party</ID>" &
                                  "</HEADER>" &
                                  "<BODY>" &
                                    "<DESC>" &
                                      "<STATICVARIABLES>" &
                       "<EXPLODEFLAG>Yes</EXPLODEFLAG>" &
                                        "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" &
                                        "<SVFROMDATE TYPE=" & ControlChars.Quote & "Date" & ControlChars.Quote & ">" & ControlChars.Quote & Month_StartDate & ControlChars.Quote & "</SVFROMDATE>" &
                                        "<SVTODATE TYPE=" & ControlChars.Quote & "Date" & ControlChars.Quote & ">" & ControlChars.Quote & Month_EndDate & ControlChars.Quote & "</SVTODATE>" &
                                      "</STATICVARIABLES>" &
                                      "<TDL>" &
                                        "<TDLMESSAGE>" &
                                          "<COLLECTION NAME=" & ControlChars.Quote & "Vouchers of Party" & ControlChars.Quote & " ISMODIFY=" & ControlChars.Quote & "No" & ControlChars.Quote & ">" &
                                         "<TYPE>VOUCHERS:LEDGER</TYPE>" &
                                            "<CHILDOF>" & ControlChars.Quote & Ledger & ControlChars.Quote & "</CHILDOF>" &
                                            "<FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH>" &
                                          "</COLLECTION>" &
                                        "</TDLMESSAGE>" &
                                      "</TDL>" &
                                    "</DESC>" &
                                  "</BODY>" &
                                "</ENVELOPE>"

                    Response = Nothing
                    ' Any exception from Response_TallyRequest goes to the Catch below, which ends
                    ' the whole method.
                    Response = Response_TallyRequest()
                    Try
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
                            ' With none of the listed references in the name, every "?" is deleted
                            ' from the response; U+FFFD characters are left as they are.
                            Response = Response.Replace("?", "")
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        HttpReplace()
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    ' Reached when building the envelope or calling Response_TallyRequest throws.
                    ' The method ends here, so ledgers later in the checked list are not
                    ' requested. No sheet is written, even for ledgers already read into the grid.
                    EndProgressBar()
                    MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try
                Try
                    ' HttpReplace takes no arguments and a failure in it is ignored. It runs after
                    ' Response is set and before Response is checked and parsed.
                    HttpReplace()
                Catch ex As Exception
                End Try

                ' The progress display is ended and reshown with a message naming the current
                ' ledger before its response is parsed.
                EndProgressBar()
                ' Ledger is shown in its escaped form here, e.g. "A &amp; B".
                processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")
                ' In Visual Basic a string compared with Nothing counts as equal both when it is
                ' Nothing and when it is empty. Either way Return ends the whole method, not just
                ' this ledger, so no sheet is produced.
                If Response = Nothing Then
                    EndProgressBar()
                    Return
                End If

                Try
                    Dim input = Response
                    ' Strips encoded CR/LF pairs, lone CRs and LFs, and &quot; before parsing.
                    ' Multi-line narrations come through on one line and double quotes are gone.
                    ' The pair is listed first so CR+LF is removed as one match.
                    Dim reg As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    Dim result As String = reg.Replace(input, "")
                    Response = result
                Catch ex As Exception
                End Try
                Try
                    ' The reply is parsed straight from memory first. If it is not well formed,
                    ' GetNewXMLFile receives the text and the document is loaded instead from
                    ' test_Db.XML under pfFolderPath. If that load fails too, the outer Catch
                    ' drops this ledger without a message and the loop moves on.
                    Dim xxd As New XmlDocument()
                    Try
                        xxd.Load(New IO.StringReader(Response))
                    Catch ex As Exception
                        GetNewXMLFile(Response)
                        xxd.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                    End Try
                    ' The absolute XPath picks every VOUCHER element under
                    ' ENVELOPE/BODY/DATA/COLLECTION; a reply shaped any other way gives an empty
                    ' list and no rows.
                    Dim N As XmlNodeList = xxd.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")
                    For Each book As XmlNode In N
                        ' These hold one voucher's values and are reset for each VOUCHER node. A
                        ' missing element therefore leaves its cell empty instead of showing the
                        ' previous voucher's value.
                        Dim vDate As String = ""
                        Dim vType As String = ""
                        Dim vNo As String = ""
                        Dim Narratn As String = ""
                        Dim VNarr As String = Nothing
                        Dim VchDate As String = Nothing
                        Dim IsOptional As String = "NO"
                        Try
                            ' DATE, VOUCHERTYPENAME, VOUCHERNUMBER and ISOPTIONAL are read in one
                            ' Try. If one is missing, SelectSingleNode returns Nothing, reading
                            ' InnerText throws, and the rest of this block is skipped. When DATE
                            ' or VOUCHERTYPENAME is the missing one, the sales test below never
                            ' runs and the voucher is still listed.
                            vDate = book.SelectSingleNode("DATE").InnerText
                            vType = book.SelectSingleNode("VOUCHERTYPENAME").InnerText
                            Try
                                ' Only vouchers whose type name contains "sale" in any case pass,
                                ' so "Sales", "SALES - GST" and "Wholesale" are kept and "Receipt"
                                ' is skipped. Continue For moves to the next VOUCHER before any
                                ' row is added.
                                Dim mvSales As String = LCase(vType)
                                If mvSales.Contains("sale") Then
                                Else
                                    Continue For
                                End If
                            Catch ex As Exception
                            End Try
                            vNo = book.SelectSingleNode("VOUCHERNUMBER").InnerText
                            IsOptional = book.SelectSingleNode("ISOPTIONAL").InnerText
                            ' The comparison ignores case. With ISOPTIONAL "Yes" and VOUCHERNUMBER
                            ' "17", the number shown becomes "(Optional) 17".
                            If LCase(IsOptional) = LCase("Yes") Then
                                vNo = "(" & "Optional" & ") " & vNo
                            End If
                        Catch ex As Exception
                        End Try
                        Try
                            ' PARTYNAME is read in its own Try so that a voucher without one still
                            ' gets its other fields; it goes to cell 6.
                            Narratn = book.SelectSingleNode("PARTYNAME").InnerText
                        Catch ex As Exception
                        End Try
                        Try
                            ' NARRATION is read separately too, and it is written only to the
                            ' first row of the voucher.
                            VNarr = book.SelectSingleNode("NARRATION").InnerText
                            VNarr = VNarr.Replace("&#13;&#10;", "")
                        Catch ex As Exception
                        End Try
                        Try
                            ' DATE is expected as yyyyMMdd. For "20240415" the parts are "15",
                            ' "04" and "2024", and the cell gets "15 " & getMonthName("04") & "
                            ' 2024". The CDate result is overwritten on the next line. If CDate
                            ' throws under the current culture, the Catch builds the same text, so
                            ' the cell has the same format either way.
                            If vDate IsNot Nothing AndAlso vDate.Length >= 8 Then
                                VchDate = CDate(vDate.Substring(6, 2) & "/" & vDate.Substring(4, 2) & "/" & vDate.Substring(0, 4))
                                VchDate = vDate.Substring(6, 2) & " " & getMonthName(vDate.Substring(4, 2)) & " " & vDate.Substring(0, 4)
                            End If
                        Catch ex As Exception
                            ' A DATE shorter than 8 characters never reaches this block; it leaves the
                            ' date cell empty.
                            VchDate = vDate.Substring(6, 2) & " " & getMonthName(vDate.Substring(4, 2)) & " " & vDate.Substring(0, 4)
                        End Try

                        ' Each voucher gets one row here, with date, type, number, party and
                        ' narration in cells 0, 2, 3, 6 and 7. Cell 1 takes a ledger name and cell
                        ' 4 or 5 an amount from the first entry found below. Cells 8 and 9 are
                        ' filled later from the ODBC ledger list. Rows are addressed as RowCount -
                        ' 1, which relies on the new row being the last one.
                        Me.DGV_DisplayExt.Rows.Add()
                        Me.DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = VchDate
                        Me.DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = vType
                        Me.DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = vNo
                        Me.DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(6).Value = Narratn
                        Me.DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(7).Value = VNarr
                        ' Entries come from three places in turn: LEDGERENTRIES.LIST,
                        ' ALLLEDGERENTRIES.LIST, and ACCOUNTINGALLOCATIONS.LIST inside
                        ' ALLINVENTORYENTRIES.LIST. VchCount is shared by all three loops, so only
                        ' the very first entry found fills the voucher's own row. Every later
                        ' entry, from any list, gets a new row. A voucher with no entries in any
                        ' list keeps one row with empty ledger and amount cells.
                        Dim ll5 As XmlNodeList = book.SelectNodes("LEDGERENTRIES.LIST")
                        Dim VchCount As Integer = 0
                        For Each Ledg As XmlNode In ll5
                            If VchCount = 0 Then
                                Dim aLedg As String = ""
                                Dim cAmt As String = ""
                                Try
                                    ' A missing LEDGERNAME or AMOUNT leaves that value, and any
                                    ' not yet read, as an empty string. An empty amount has no
                                    ' minus sign, so it lands as an empty value in cell 5.
                                    aLedg = Ledg.SelectSingleNode("LEDGERNAME").InnerText
                                    cAmt = Ledg.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                Me.DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = aLedg
                                ' A minus sign anywhere in AMOUNT sends the value to cell 4;
                                ' otherwise it goes to cell 5. "-25000.00" becomes "25000.00" in
                                ' cell 4. When the text has "=", only the part after the first "="
                                ' is kept. "-10.00 EUR = -₹ 900.00" gives " -₹ 900.00", removing
                                ' "-₹ " leaves " 900.00", and the cleanup pass after the loops
                                ' strips the space.
                                If cAmt.Contains("-") Then
                                    If cAmt.Contains("=") Then
                                        Dim f() As String = cAmt.Split("=")
                                        Me.DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = f(1).Replace("-₹ ", "")
                                    Else
                                        Me.DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = cAmt.Replace("-", "")
                                    End If
                                Else
                                    ' Without a minus sign the value goes to cell 5 as it stands.
                                    ' With "=", it goes in as the text after it minus " ₹ ", so
                                    ' "2.00 EUR = ₹ 180.00" gives "180.00".
                                    If cAmt.Contains("=") Then
                                        Dim f() As String = cAmt.Split("=")
                                        Me.DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = f(1).Replace(" ₹ ", "")
                                    Else
                                        Me.DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = cAmt
                                    End If
                                End If
                            Else
                                ' Every entry after the first gets its own row that repeats the
                                ' voucher's date, type, number and party but not its narration, so
                                ' cell 7 is filled only on the voucher's first row. The amount
                                ' handling below matches the first-entry branch.
                                Me.DGV_DisplayExt.Rows.Add()
                                Me.DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = VchDate
                                Me.DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = vType
                                Me.DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = vNo
                                Me.DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(6).Value = Narratn
                                Dim aLedg As String = ""
                                Dim cAmt As String = ""
                                Try
                                    aLedg = Ledg.SelectSingleNode("LEDGERNAME").InnerText
                                    cAmt = Ledg.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                Me.DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = aLedg
                                If cAmt.Contains("-") Then
                                    If cAmt.Contains("=") Then
                                        Dim f() As String = cAmt.Split("=")
                                        Me.DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = f(1).Replace("-₹ ", "")
                                    Else
                                        Me.DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = cAmt.Replace("-", "")
                                    End If
                                Else
                                    If cAmt.Contains("=") Then
                                        Dim f() As String = cAmt.Split("=")
                                        Me.DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = f(1).Replace(" ₹ ", "")
                                    Else
                                        Me.DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = cAmt
                                    End If
                                End If
                            End If
                            ' Counts entries across the whole voucher; it is not reset before the
                            ' next two lists.
                            VchCount = VchCount + 1
                        Next
                        Try
                            ' ALLLEDGERENTRIES.LIST continues the same count. If VchCount is still
                            ' 0 here, this list's first entry fills the voucher's row. An error in
                            ' this list stops only this list and keeps the rows already added.
                            Dim ll51 As XmlNodeList = book.SelectNodes("ALLLEDGERENTRIES.LIST")
                            For Each Ledg1 As XmlNode In ll51
                                If VchCount = 0 Then
                                    Dim aLedg As String = ""
                                    Dim cAmt As String = ""
                                    Try
                                        aLedg = Ledg1.SelectSingleNode("LEDGERNAME").InnerText
                                        cAmt = Ledg1.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    Me.DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = aLedg
                                    If cAmt.Contains("-") Then
                                        If cAmt.Contains("=") Then
                                            Dim f() As String = cAmt.Split("=")
                                            Me.DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = f(1).Replace("-₹ ", "")
                                        Else
                                            Me.DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = cAmt.Replace("-", "")
                                        End If
                                    Else
                                        If cAmt.Contains("=") Then
                                            Dim f() As String = cAmt.Split("=")
                                            Me.DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = f(1).Replace(" ₹ ", "")
                                        Else
                                            Me.DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = cAmt
                                        End If
                                    End If
                                Else
                                    Me.DGV_DisplayExt.Rows.Add()
                                    Me.DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = VchDate
                                    Me.DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = vType
                                    Me.DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = vNo
                                    Me.DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(6).Value = Narratn
                                    Dim aLedg As String = ""
                                    Dim cAmt As String = ""
                                    Try
                                        aLedg = Ledg1.SelectSingleNode("LEDGERNAME").InnerText
                                        cAmt = Ledg1.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    Me.DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = aLedg
                                    If cAmt.Contains("-") Then
                                        If cAmt.Contains("=") Then
                                            Dim f() As String = cAmt.Split("=")
                                            Me.DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = f(1).Replace("-₹ ", "")
                                        Else
                                            Me.DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = cAmt.Replace("-", "")
                                        End If
                                    Else
                                        If cAmt.Contains("=") Then
                                            Dim f() As String = cAmt.Split("=")
                                            Me.DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = f(1).Replace(" ₹ ", "")
                                        Else
                                            Me.DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = cAmt
                                        End If
                                    End If
                                End If
                                VchCount = VchCount + 1
                            Next
                        Catch ex As Exception
                        End Try
                        Try
                            ' Accounting allocations nested in ALLINVENTORYENTRIES.LIST are
                            ' handled the same way and also continue VchCount. Their ledger names
                            ' and amounts appear as further rows of the voucher.
                            Dim ll51 As XmlNodeList = book.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                            For Each Ledg1 As XmlNode In ll51
                                If VchCount = 0 Then
                                    Dim aLedg As String = ""
                                    Dim cAmt As String = ""
                                    Try
                                        aLedg = Ledg1.SelectSingleNode("LEDGERNAME").InnerText
                                        cAmt = Ledg1.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    Me.DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = aLedg
                                    If cAmt.Contains("-") Then
                                        If cAmt.Contains("=") Then
                                            Dim f() As String = cAmt.Split("=")
                                            Me.DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = f(1).Replace("-₹ ", "")
                                        Else
                                            Me.DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = cAmt.Replace("-", "")
                                        End If
                                    Else
                                        If cAmt.Contains("=") Then
                                            Dim f() As String = cAmt.Split("=")
                                            Me.DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = f(1).Replace(" ₹ ", "")
                                        Else
                                            Me.DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = cAmt
                                        End If
                                    End If
                                Else
                                    Me.DGV_DisplayExt.Rows.Add()
                                    Me.DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = VchDate
                                    Me.DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = vType
                                    Me.DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = vNo
                                    Me.DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(6).Value = Narratn
                                    Dim aLedg As String = ""
                                    Dim cAmt As String = ""
                                    Try
                                        aLedg = Ledg1.SelectSingleNode("LEDGERNAME").InnerText
                                        cAmt = Ledg1.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    Me.DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = aLedg
                                    If cAmt.Contains("-") Then
                                        If cAmt.Contains("=") Then
                                            Dim f() As String = cAmt.Split("=")
                                            Me.DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = f(1).Replace("-₹ ", "")
                                        Else
                                            Me.DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = cAmt.Replace("-", "")
                                        End If
                                    Else
                                        If cAmt.Contains("=") Then
                                            Dim f() As String = cAmt.Split("=")
                                            Me.DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = f(1).Replace(" ₹ ", "")
                                        Else
                                            Me.DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = cAmt
                                        End If
                                    End If
                                End If
                                VchCount = VchCount + 1
                            Next
                        Catch ex As Exception
                        End Try
                    Next
                Catch ex As Exception
                End Try
            Next
            ' The ledger list is read over ODBC only when a group column was requested. Any
            ' failure in this block is shown and leaves those columns empty.
            If Chk_MW_Trans_Parent.Checked = True Or Chk_MW_Trans_PriGrp.Checked = True Then
                Try
                    Dim con As New Odbc.OdbcConnection
                    Dim dt As New DataTable
                    Try
                        ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, and the DSN
                        ' is chosen to match, since an ODBC driver must have the same bitness as
                        ' the process. With any other size, con keeps no connection string, Open
                        ' throws, and the Catch below shows the message.
                        If IntPtr.Size = 4 Then
                            con = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                        ElseIf IntPtr.Size = 8 Then
                            con = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                        End If
                    Catch ex As Exception
                    End Try
                    Dim str As String = ""
                    ' The query returns name, parent and primary group for every ledger, read as
                    ' dr(0), dr(1) and dr(2) below.
                    str = "Select $Name,$Parent,$_PrimaryGroup from ListofAllLedgers"
                    con.Open()
                    ' Finally closes the connection whether or not Fill succeeds; a failure still
                    ' reaches the outer Catch and its message box.
                    Try
                        Dim adapter1 As New OdbcDataAdapter(str, con)
                        adapter1.Fill(dt)
                    Finally
                        con.Close()
                    End Try
                    ' Each ledger from the list is compared, ignoring case, with cell 1 of every
                    ' grid row. Matching rows get the parent in cell 8 and the primary group in
                    ' cell 9. Both cells are filled whichever box was ticked; the unticked column
                    ' is deleted from the sheet later. Rows with no match keep both cells empty,
                    ' and when a name is listed twice the later row wins. The work grows as ledger
                    ' count times grid rows.
                    For Each dr As DataRow In dt.Rows
                        For [iN] = 0 To DGV_DisplayExt.RowCount - 1
                            If LCase(dr(0)) = LCase(DGV_DisplayExt.Rows([iN]).Cells(1).Value) Then
                                Me.DGV_DisplayExt.Rows.Item([iN]).Cells(8).Value = dr(1)
                                Me.DGV_DisplayExt.Rows.Item([iN]).Cells(9).Value = dr(2)
                            End If
                        Next
                    Next
                Catch ex As Exception
                    MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Try
            End If
            Try
                ' Reduces cells 4 and 5 of every row to digits and dots so the pasted values read
                ' as numbers. For example, "₹ 1,25,000.00" becomes "125000.00", and a cell with no
                ' digits ends up empty.
                For i As Integer = 0 To DGV_DisplayExt.Rows.Count - 1
                    If DGV_DisplayExt.Rows(i).Cells(4).Value IsNot Nothing Then
                        DGV_DisplayExt.Rows(i).Cells(4).Value = DGV_DisplayExt.Rows(i).Cells(4).Value.ToString().Replace("-", "")
                        Dim DataValue4 As String = DGV_DisplayExt.Rows(i).Cells(4).Value
                        If DataValue4 <> Nothing Then
                            ' For Each walks the text the variable held when the loop began, so
                            ' reassigning DataValue4 inside it is allowed. Each Replace drops
                            ' every copy of that character at once, and later visits to the same
                            ' character find nothing left to remove.
                            For Each c As Char In DataValue4
                                Select Case c
                                    Case "0"c To "9"c
                                    Case "."c
                                    Case Else
                                        DataValue4 = DataValue4.Replace(c, String.Empty)  'Remove the current character
                                End Select
                            Next
                        End If
                        DGV_DisplayExt.Rows(i).Cells(4).Value = DataValue4
                    End If
                    ' Cell 5 gets the same treatment without the separate minus step; the
                    ' character loop removes any minus sign anyway.
                    If DGV_DisplayExt.Rows(i).Cells(5).Value IsNot Nothing Then
                        Dim DataValue5 As String = DGV_DisplayExt.Rows(i).Cells(5).Value
                        If DataValue5 <> Nothing Then
                            For Each c As Char In DataValue5
                                Select Case c
                                    Case "0"c To "9"c
                                    Case "."c
                                    Case Else
                                        DataValue5 = DataValue5.Replace(c, String.Empty)  'Remove the current character
                                End Select
                            Next
                        End If
                        DGV_DisplayExt.Rows(i).Cells(5).Value = DataValue5
                    End If
                Next
            Catch ex As Exception
            End Try
            ' Right alignment is set on grid columns 4 and 5, the two amount columns, for the
            ' on-screen grid; the sheet gets its own alignment below.
            DGV_DisplayExt.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_DisplayExt.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            ' GFName is a form-level field chosen from MonthName and the detail or summary option,
            ' so "AllVch_April" with Rb_MW_Details gives "SalesReg_Det_April". If MonthName
            ' matches none of the twelve values, or neither option is checked, GFName keeps
            ' whatever it held before.
            If MonthName = "AllVch_April" Then
                If Rb_MW_Details.Checked = True Then
                    GFName = "SalesReg_Det_April"
                ElseIf Rb_MW_Summary.Checked = True Then
                    GFName = "SalesReg_Sum_April"
                End If
            ElseIf MonthName = "AllVch_May" Then
                If Rb_MW_Details.Checked = True Then
                    GFName = "SalesReg_Det_May"
                ElseIf Rb_MW_Summary.Checked = True Then
                    GFName = "SalesReg_Sum_May"
                End If
            ElseIf MonthName = "AllVch_June" Then
                If Rb_MW_Details.Checked = True Then
                    GFName = "SalesReg_Det_June"
                ElseIf Rb_MW_Summary.Checked = True Then
                    GFName = "SalesReg_Sum_June"
                End If
            ElseIf MonthName = "AllVch_July" Then
                If Rb_MW_Details.Checked = True Then
                    GFName = "SalesReg_Det_July"
                ElseIf Rb_MW_Summary.Checked = True Then
                    GFName = "SalesReg_Sum_July"
                End If
            ElseIf MonthName = "AllVch_August" Then
                If Rb_MW_Details.Checked = True Then
                    GFName = "SalesReg_Det_Aug"
                ElseIf Rb_MW_Summary.Checked = True Then
                    GFName = "SalesReg_Sum_Aug"
                End If
            ElseIf MonthName = "AllVch_September" Then
                If Rb_MW_Details.Checked = True Then
                    GFName = "SalesReg_Det_Sep"
                ElseIf Rb_MW_Summary.Checked = True Then
                    GFName = "SalesReg_Sum_Sep"
                End If
            ElseIf MonthName = "AllVch_October" Then
                If Rb_MW_Details.Checked = True Then
                    GFName = "SalesReg_Det_Oct"
                ElseIf Rb_MW_Summary.Checked = True Then
                    GFName = "SalesReg_Sum_Oct"
                End If
            ElseIf MonthName = "AllVch_November" Then
                If Rb_MW_Details.Checked = True Then
                    GFName = "SalesReg_Det_Nov"
                ElseIf Rb_MW_Summary.Checked = True Then
                    GFName = "SalesReg_Sum_Nov"
                End If
            ElseIf MonthName = "AllVch_December" Then
                If Rb_MW_Details.Checked = True Then
                    GFName = "SalesReg_Det_Dec"
                ElseIf Rb_MW_Summary.Checked = True Then
                    GFName = "SalesReg_Sum_Dec"
                End If
            ElseIf MonthName = "AllVch_January" Then
                If Rb_MW_Details.Checked = True Then
                    GFName = "SalesReg_Det_Jan"
                ElseIf Rb_MW_Summary.Checked = True Then
                    GFName = "SalesReg_Sum_Jan"
                End If
            ElseIf MonthName = "AllVch_February" Then
                If Rb_MW_Details.Checked = True Then
                    GFName = "SalesReg_Det_Feb"
                ElseIf Rb_MW_Summary.Checked = True Then
                    GFName = "SalesReg_Sum_Feb"
                End If
            ElseIf MonthName = "AllVch_March" Then
                If Rb_MW_Details.Checked = True Then
                    GFName = "SalesReg_Det_March"
                ElseIf Rb_MW_Summary.Checked = True Then
                    GFName = "SalesReg_Sum_march"
                End If
            End If
            ' With no rows at all, a sheet is still added and named, so the month appears in
            ' Ary_SelectedMonthNames. The sheet shows "No Records Found" in A1, and the method
            ' returns before any of the formatting below.
            If DGV_DisplayExt.RowCount = 0 Then
                Dim sheet As Object
                ' Worksheets.Add takes Before, After, Count and Type. Passing the active sheet as
                ' After puts the new sheet right behind it and makes it the active sheet, which
                ' every ActiveSheet call after this relies on.
                sheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(System.Reflection.Missing.Value, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name), System.Reflection.Missing.Value, System.Reflection.Missing.Value)
                Dim gfN As String = ""
                gfN = GFName
                Try
                    ' ListOfSheetNames turns GFName into the name used. The same name is recorded
                    ' in Ary_SelectedMonthNames only when renaming succeeds, since a failure skips
                    ' the Add as well.
                    Dim sheetNameMethod As String = ListOfSheetNames(gfN)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = sheetNameMethod
                    Ary_SelectedMonthNames.Add(sheetNameMethod)
                Catch ex As Exception
                End Try
                Try
                    ' Clears the whole sheet, A1 through XFD1048576, before writing the message.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
                    Globals.ThisAddIn.Application.ActiveSheet.range("A1").select()
                Catch ex As Exception
                End Try
                EndProgressBar()
                Exit Sub
            End If
            Dim sheet1 As Object
            ' Same insertion as in the empty case: the new sheet goes after the active one and
            ' becomes active.
            sheet1 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(System.Reflection.Missing.Value, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name), System.Reflection.Missing.Value, System.Reflection.Missing.Value)
            Dim gfN1 As String = ""
            gfN1 = GFName
            Try
                Dim sheetNameMethod As String = ListOfSheetNames(gfN1)
                Globals.ThisAddIn.Application.ActiveSheet.Name = sheetNameMethod
                Ary_SelectedMonthNames.Add(sheetNameMethod)
            Catch ex As Exception
            End Try
            Try
                Delimiters()
            Catch ex As Exception
            End Try
            ' Row 1 takes the grid's header texts, one cell per grid column, so the headers follow
            ' the order of the pasted data. These are also the texts the column-removal loop
            ' searches for later.
            For Column As Integer = 0 To DGV_DisplayExt.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, Column + 1) = DGV_DisplayExt.Columns(Column).HeaderText.ToString()
            Next
            Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            With xlWorkSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True
                ' The grid is copied without headers, since row 1 already has them, as
                ' tab-separated Unicode text, and pasted at A2. This moves every row in one
                ' operation instead of cell by cell. Whatever the clipboard held before is
                ' replaced.
                DGV_DisplayExt.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_DisplayExt.SelectAll()
                Dim result As String = TryCast(DGV_DisplayExt.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(result, TextDataFormat.UnicodeText)
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").select()
                Globals.ThisAddIn.Application.ActiveSheet.Paste()
            End With
            ' releaseObject1 gets the local sheet reference; later steps use
            ' Globals.ThisAddIn.Application.ActiveSheet directly.
            releaseObject1(xlWorkSheet)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            ' With row 2 selected, FreezePanes keeps row 1 fixed while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            ' After AutoFit, any column wider than 80 is capped at 80 and set to wrap, so long
            ' texts such as narrations grow in height instead of width.
            For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, (i + 1)).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, (i + 1)).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, (i + 1)).select()
            Next
            Try
                ' Selecting A2's entire column right-aligns column A, and the next steps do the
                ' same for columns D, E and F. If one step fails, the Catch leaves the columns
                ' after it as they were.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 1).select()
            Catch ex As Exception
            End Try
            Try
                ' Columns E and F hold the amounts from grid cells 4 and 5 and get the workbook's
                ' Comma number style.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception
            End Try
            Dim iCount As Integer
            Dim sheet2 As String
            ' UsedRange.Rows.Count includes the header. For 120 pasted rows iCount is 121, and
            ' data runs from row 2 to row 121, as long as the used range starts at row 1.
            iCount = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            sheet2 = Globals.ThisAddIn.Application.ActiveSheet.Name
            Try
                ' The range spans ten columns, A to J, when a group column was requested, and
                ' eight, A to H, otherwise. The same choice sets the sort range below.
                If Chk_MW_Trans_Parent.Checked = True Or Chk_MW_Trans_PriGrp.Checked = True Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:J" & iCount & "").Select()
                Else
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:H" & iCount & "").Select()
                End If
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Activate
                ' Sort fields are cleared first so that keys left from an earlier sort on this
                ' sheet do not come before the six added here.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(sheet2 & "").Sort.SortFields.Clear()
                ' Six ascending keys in priority order: A, B, C, D, E, then F. Column B is only
                ' compared between rows that tie on A, and so on down the list.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(sheet2 & "").Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("A2:A" & iCount & ""), SortOn:=Microsoft.Office.Interop.Excel.XlSortOn.xlSortOnValues, Order:=Microsoft.Office.Interop.Excel.XlSortOrder.xlAscending, DataOption:=Microsoft.Office.Interop.Excel.XlSortDataOption.xlSortNormal)
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(sheet2 & "").Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("B2:B" & iCount & ""), SortOn:=Microsoft.Office.Interop.Excel.XlSortOn.xlSortOnValues, Order:=Microsoft.Office.Interop.Excel.XlSortOrder.xlAscending, DataOption:=Microsoft.Office.Interop.Excel.XlSortDataOption.xlSortNormal)
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(sheet2 & "").Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("C2:C" & iCount & ""), SortOn:=Microsoft.Office.Interop.Excel.XlSortOn.xlSortOnValues, Order:=Microsoft.Office.Interop.Excel.XlSortOrder.xlAscending, DataOption:=Microsoft.Office.Interop.Excel.XlSortDataOption.xlSortNormal)
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(sheet2 & "").Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("D2:D" & iCount & ""), SortOn:=Microsoft.Office.Interop.Excel.XlSortOn.xlSortOnValues, Order:=Microsoft.Office.Interop.Excel.XlSortOrder.xlAscending, DataOption:=Microsoft.Office.Interop.Excel.XlSortDataOption.xlSortNormal)
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(sheet2 & "").Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("E2:E" & iCount & ""), SortOn:=Microsoft.Office.Interop.Excel.XlSortOn.xlSortOnValues, Order:=Microsoft.Office.Interop.Excel.XlSortOrder.xlAscending, DataOption:=Microsoft.Office.Interop.Excel.XlSortDataOption.xlSortNormal)
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(sheet2 & "").Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("F2:F" & iCount & ""), SortOn:=Microsoft.Office.Interop.Excel.XlSortOn.xlSortOnValues, Order:=Microsoft.Office.Interop.Excel.XlSortOrder.xlAscending, DataOption:=Microsoft.Office.Interop.Excel.XlSortDataOption.xlSortNormal)
                With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(sheet2 & "").Sort
                    If Chk_MW_Trans_Parent.Checked = True Or Chk_MW_Trans_PriGrp.Checked = True Then
                        .SetRange(Globals.ThisAddIn.Application.ActiveSheet.Range("A1:J" & iCount & ""))
                    Else
                        .SetRange(Globals.ThisAddIn.Application.ActiveSheet.Range("A1:H" & iCount & ""))
                    End If
                    ' Header xlYes keeps row 1 out of the sort, since the range starts at A1.
                    .Header = Microsoft.Office.Interop.Excel.XlYesNoGuess.xlYes
                    .MatchCase = False
                    .Orientation = Microsoft.Office.Interop.Excel.Constants.xlBoth
                    .SortMethod = Microsoft.Office.Interop.Excel.XlSortMethod.xlPinYin
                    .Apply()
                End With
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Catch ex As Exception
            End Try
            Try
                ' Details keeps every row. Summary deletes each row whose column E cell is blank,
                ' so only rows with an amount in column E, taken from grid cell 4, remain.
                If Rb_MW_Details.Checked = True Then
                    Exit Try
                ElseIf Rb_MW_Summary.Checked = True Then
                    Try
                        ' SpecialCells raises an error when no blank cells are found; the inner
                        ' Catch absorbs it and leaves the sheet as it is.
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("E").SpecialCells(Microsoft.Office.Interop.Excel.XlCellType.xlCellTypeBlanks).EntireRow.Delete()
                    Catch ex As Exception
                    End Try
                End If
            Catch ex As Exception
            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                Globals.ThisAddIn.Application.ScreenUpdating = False
                ' Scans header cells from column 20 back to column 1 and deletes each column whose
                ' header names an option left unticked. Going backward means a deletion only
                ' shifts columns already checked. Going forward, the column right after a deleted
                ' one would move into the current index and be skipped.
                Dim iNM As Integer = 20
                Do Until iNM < 1
                    If Chk_MW_PartyLedgerName.Checked = False Then
                        ' Headers are matched against "PartyLedgerName", "Narration",
                        ' "PrimaryGroup" and "Parent" as written; a header spelled any other way
                        ' is kept.
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, iNM).Value = "PartyLedgerName" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(iNM).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    End If
                    If Chk_MW_Narration.Checked = False Then
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, iNM).Value = "Narration" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(iNM).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    End If
                    If Chk_MW_Trans_PriGrp.Checked = False Then
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, iNM).Value = "PrimaryGroup" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(iNM).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    End If
                    If Chk_MW_Trans_Parent.Checked = False Then
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, iNM).Value = "Parent" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(iNM).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    End If
                    iNM = iNM - 1
                Loop
            Catch ex As Exception
            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            EndProgressBar()
            Try
                ' test_Db.XML is the file the parse fallback loads. It is deleted here if present,
                ' and a failure to delete is ignored.
                If File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then
                    File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try
            FreezeHeaderRow()
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' AutoFilter with no arguments toggles the filter on the region around A1; on the new
            ' sheet it turns the filter arrows on in row 1.
            Globals.ThisAddIn.Application.Selection.AutoFilter()
        Catch ex As Exception
            ' Any exception not handled inside the steps above lands here, and screen updating and
            ' alerts are turned back on.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
        ' These lines run after both the normal path and the error path and apply to whatever
        ' sheet is active then. They end the progress display and center and bold row 1.
        EndProgressBar()
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
    End Sub
#End Region

  End Class
