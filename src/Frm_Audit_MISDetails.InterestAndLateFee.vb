' Fetches the vouchers of each ledger in Ary_InterestLateFeeLedgers over a financial-year range
' and lists their ledger lines on a new sheet of the active Excel workbook. For every ledger the
' name is escaped for XML and placed into the request held in the shared RequestXML field, and
' then Response_TallyRequest is called. The returned text is patched for accented letters,
' stripped of encoded line breaks, quote entities and a control character, and parsed as XML. Each
' voucher's ledger entries become rows of the DGV_DisplayExt grid, which collects rows for all
' ledgers and is what the export step reads. After the loop, amount text is reduced to digits and
' a point, and the grid is copied through the clipboard into a sheet inserted after the active one
' and then formatted.
Imports System.Data.OleDb
Imports System.IO
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools.Ribbon
Imports Microsoft.VisualBasic.ApplicationServices
Imports Microsoft.VisualStudio.Tools.Applications.Runtime
Imports WINCER_GRD.GridCell
Imports T_CAAT.GlobalVariable1
Imports System.Collections.Generic
Imports System.Linq
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.Text.RegularExpressions

Imports iTextSharp.text.pdf
Imports System.Runtime.InteropServices
Imports Newtonsoft.Json
Imports Microsoft.Win32.TaskScheduler
Imports System.Diagnostics

Partial Public Class Frm_Audit_MISDetails
    Inherits System.Windows.Forms.Form

    Private Sub InterestAndLateFee()
        ' Excel redraws and prompts are switched off for the whole run. The connection-error exit
        ' below turns ScreenUpdating back on, and the outer catch at the end turns both back on.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        ' The grid is unbound first because a DataGridView refuses Rows.Clear while it has a
        ' DataSource, so clearing alone would throw. Rows from an earlier run are dropped here,
        ' because every ledger below appends to this same grid.
        DGV_DisplayExt.DataSource = Nothing
        DGV_DisplayExt.Rows.Clear()
        Try

            ' Response and RequestXML are reset only once, before the loop. RequestXML is a shared
            ' field that is filled again for each ledger before Response_TallyRequest is called.
            StartProgressBar1()
            Dim Response As String
            Response = Nothing
            RequestXML = Nothing

            ' Each ledger gets one request and one parse. Rows from all ledgers pile up in the
            ' same grid, in ledger order, and are exported together after the loop ends.
            For Each LedgerObj As Object In Ary_InterestLateFeeLedgers
                ' Ledger is a shared field rebuilt from the list item on each pass, so escaping
                ' done in one pass never carries into the next. Within a pass, the escaped value
                ' is what every later step sees.
                Ledger = LedgerObj.ToString()


                ' Each check below runs in turn, so every listed character found is rewritten. The
                ' "&" must become "&amp;" because the name is placed raw inside the XML request.
                ' Accented letters become numeric character references, e.g. "Ê" becomes "&#202;",
                ' and the reply handling below looks for those same references.
                If Ledger.Contains("&") Then
                    Try
                        ' Escaping "&" has to come before the accented-letter steps. If it ran
                        ' afterwards, it would turn "&#202;" into "&amp;#202;", and the reply
                        ' lookup below, which searches Ledger for "&#202;", would no longer match.
                        Ledger = Ledger.Replace("&", "&amp;")

                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("""") Then
                    Try
                        ' Double quotes are dropped rather than escaped because the name is
                        ' wrapped in Chr(34) quotes inside CHILDOF. A name written as Interest "A"
                        ' is therefore sent as Interest A.
                        Ledger = Ledger.Replace(Chr(34), "")
                    Catch ex As Exception

                    End Try
                End If
                ' Each letter check stands on its own, so a name with several listed letters has
                ' all of them encoded. For example, "Ĉôte" becomes "&#264;&#244;te".
                If (Ledger.Contains("Â")) Then
                    Try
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
                Try

                    ' Both radio options build the same request text. It asks for vouchers of the
                    ' ledger named in CHILDOF, fetching address, date, party, ledger entries,
                    ' narration, instrument number, reference and creator.
                    If Rb_TallyGateway.Checked = True Then

                        ' The period runs from 1 April of gReMinVal to 31 March of gReMaxVal, and
                        ' each date is wrapped in quote characters. For example, gReMinVal 2022
                        ' and gReMaxVal 2023 give "01/04/2022" to "31/03/2023".
                        RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>Vouchers of Party</ID></HEADER><BODY><DESC><STATICVARIABLES><EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=""Date"">" & Chr(34) & "01/04/" & gReMinVal & Chr(34) & "</SVFROMDATE><SVTODATE TYPE=""Date"">" & Chr(34) & "31/03/" & gReMaxVal & Chr(34) & "</SVTODATE></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No""><TYPE>VOUCHERS:LEDGER</TYPE><CHILDOF>" & Chr(34) & Ledger & Chr(34) & "</CHILDOF><FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                    ElseIf Rb_Custom.Checked = True Then
                        RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>Vouchers of Party</ID></HEADER><BODY><DESC><STATICVARIABLES><EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=""Date"">" & Chr(34) & "01/04/" & gReMinVal & Chr(34) & "</SVFROMDATE><SVTODATE TYPE=""Date"">" & Chr(34) & "31/03/" & gReMaxVal & Chr(34) & "</SVTODATE></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No""><TYPE>VOUCHERS:LEDGER</TYPE><CHILDOF>" & Chr(34) & Ledger & Chr(34) & "</CHILDOF><FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                    End If

                    'please don't disturb this process
                    Response = Nothing
                    ' RequestXML is assigned just above and is not passed in, so this call must
                    ' come after the assignment. The string it returns is the raw reply that every
                    ' later step edits.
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
                            Response = Response.Replace("?", "")
                        End If

                    Catch ex As Exception

                    End Try
                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try
                Catch ex As Exception
                    ' A failure while building or sending the request ends the whole method. The
                    ' progress bar is closed and the message is shown, and rows already gathered
                    ' for earlier ledgers are never written to a sheet.
                    EndProgressBar()
                    MessageBox.Show("Error in Tally Connection: " & ex.Message(), "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try

                Try
                    HttpReplace()
                Catch ex As Exception

                End Try

                EndProgressBar()
                ' The message shows Ledger as escaped, e.g. "A &amp; B".
                WINCER_PF.processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")
                ' In VB a String compared with "= Nothing" is also true for "", so an empty reply
                ' skips only this ledger; the remaining ledgers are still read.
                If Response = Nothing Then
                    EndProgressBar()
                    Continue For
                End If
                Try
                    Dim aaaa As String = Response
                    ' Encoded line breaks and &quot; are removed before parsing. Multi-line values
                    ' therefore end up on one line, and quote marks inside values are lost rather
                    ' than decoded.
                    Dim CleanRegex As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)

                    Dim aaaaa As String = CleanRegex.Replace(aaaa, "")
                    Response = aaaaa
                Catch ex As Exception

                End Try
                Try
                    ' Character code 5 is not allowed in XML 1.0 text, so it is turned into a
                    ' space before parsing. Left in place, it would make the in-memory load below
                    ' throw and fall back to the file route.
                    Response = Response.Replace(Chr(5), " ")
                Catch ex As Exception

                End Try
                Try
                    Dim doc As New Xml.XmlDocument()
                    Try
                        ' The reply is parsed from memory first. Only if that throws is the reply
                        ' passed to GetNewXMLFile and the XML read back from test_Db.XML under
                        ' pfFolderPath. If that load also fails, the outer catch silently skips
                        ' this ledger and the loop moves on.
                        doc.Load(New StringReader(Response))

                    Catch ex As Exception
                        GetNewXMLFile(Response)
                        doc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                    End Try
                    ' Because the path is absolute, only VOUCHER elements directly under
                    ' ENVELOPE/BODY/DATA/COLLECTION are read. A reply without them adds no rows
                    ' for this ledger.
                    Dim Node As Xml.XmlNodeList = doc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")

                    For Each Child As Xml.XmlNode In Node
                        Dim DateElement As String = ""
                        Dim VchtypeElement As String = ""
                        Dim VchnoElement As String = ""
                        Dim NewDate As String = Nothing

                        ' The three lookups share one Try. A missing DATE therefore leaves all
                        ' three values empty even when type and number exist, and a missing type
                        ' leaves the number empty.
                        Try
                            DateElement = Child.SelectSingleNode("DATE").InnerText
                            VchtypeElement = Child.SelectSingleNode("VOUCHERTYPENAME").InnerText
                            VchnoElement = Child.SelectSingleNode("VOUCHERNUMBER").InnerText
                        Catch ex As Exception

                        End Try
                        Try

                            If (DateElement IsNot Nothing) Or (DateElement <> "") Then


                                ' DATE is read as yyyymmdd by position. For "20230415", the day is
                                ' "15", the month digits are "04" and the year is "2023", giving
                                ' "15 " & getMonthName("04") & " 2023". The CDate result is
                                ' overwritten at once, so a failed parse yields the same text
                                ' through the catch.
                                NewDate = CDate(DateElement.Substring(6, 2) & "/" & DateElement.Substring(4, 2) & "/" & DateElement.Substring(0, 4))
                                NewDate = DateElement.Substring(6, 2) & " " & getMonthName(DateElement.Substring(4, 2)) & " " & DateElement.Substring(0, 4)
                            End If
                        Catch ex As Exception
                            ' The same formatting is tried again here. If DATE is shorter than
                            ' eight characters, including the empty value left by a missing DATE
                            ' node, it throws again, and the catch around the document drops this
                            ' voucher and all remaining vouchers of the ledger.
                            NewDate = DateElement.Substring(6, 2) & " " & getMonthName(DateElement.Substring(4, 2)) & " " & DateElement.Substring(0, 4)
                        End Try
                        Try
                            DGV_DisplayExt.Refresh()
                            ' Setting ColumnCount before every Rows.Add guarantees the six columns
                            ' written below: 0 date, 1 ledger name, 2 voucher type, 3 voucher
                            ' number, 4 amounts with a minus sign, 5 other amounts.
                            DGV_DisplayExt.ColumnCount = 6


                        Catch ex As Exception

                        End Try

                        ' Each voucher gets one row up front carrying its date, type and number.
                        ' The first ledger entry found, in whichever of the three lists, fills the
                        ' rest of this row.
                        DGV_DisplayExt.Rows.Add()

                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = NewDate
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VchtypeElement
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VchnoElement

                        ' Index counts entries across all three entry lists of one voucher, not
                        ' per list. Only the very first entry (Index 0) reuses the row added
                        ' above, and each later entry adds a new row. A voucher with two
                        ' ALLLEDGERENTRIES.LIST entries and one accounting allocation yields three
                        ' rows. A voucher with no entries keeps a single row with blank name and
                        ' amounts.
                        Dim LedgerNode As Xml.XmlNodeList = Child.SelectNodes("LEDGERENTRIES.LIST")
                        Dim Index As Integer = 0
                        For Each Col As Xml.XmlNode In LedgerNode

                            If Index = 0 Then
                                Dim Ledgername As String = ""
                                Dim Amount As String = ""
                                Try
                                    Ledgername = Col.SelectSingleNode("LEDGERNAME").InnerText
                                    Amount = Col.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try

                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = Ledgername
                                ' A minus sign anywhere sends the amount to column 4, otherwise it
                                ' goes to column 5. For example, "-1500.00" lands in column 4 as
                                ' "1500.00", and "1500.00" lands in column 5. An empty amount,
                                ' left when LEDGERNAME or AMOUNT is missing, goes to column 5 as
                                ' "".
                                If Amount.Contains("-") Then
                                    If Amount.Contains("=") Then
                                        ' For an amount containing "=", only the text between the
                                        ' first and second "=" is kept. For example, "X = -₹
                                        ' 800.00" gives " -₹ 800.00", which becomes " 800.00" here
                                        ' and "800.00" after the digit filter below the loop.
                                        Dim bb() As String = Amount.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = bb(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount.Replace("-", "")
                                    End If
                                Else
                                    If Amount.Contains("=") Then
                                        Dim bb() As String = Amount.Split("=")
                                        ' Amounts without a minus sign lose only " ₹ " with a
                                        ' space on each side. Any other leftover characters are
                                        ' stripped by the filter that runs after the ledger loop.
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = bb(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount
                                    End If

                                End If
                            Else

                                Try
                                    DGV_DisplayExt.Refresh()
                                    DGV_DisplayExt.ColumnCount = 6

                                Catch ex As Exception

                                End Try

                                ' Entries after the first get a fresh row with the voucher's date,
                                ' type and number copied, so each ledger line can be read and
                                ' filtered on its own in the sheet.
                                DGV_DisplayExt.Rows.Add()

                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = NewDate
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VchtypeElement
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VchnoElement

                                Dim Ledgername As String = ""
                                Dim Amount As String = ""
                                Try
                                    Ledgername = Col.SelectSingleNode("LEDGERNAME").InnerText
                                    Amount = Col.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = Ledgername
                                If Amount.Contains("-") Then
                                    If Amount.Contains("=") Then
                                        Dim bb() As String = Amount.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = bb(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount.Replace("-", "")
                                    End If
                                Else
                                    If Amount.Contains("=") Then
                                        Dim bb() As String = Amount.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = bb(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount
                                    End If
                                End If
                            End If
                            Index = Index + 1
                        Next

                        Try


                            ' This list has its own Try, so a failure here abandons only the
                            ' remaining ALLLEDGERENTRIES.LIST entries, and the allocation list
                            ' below still runs for this voucher. Index carries on from the
                            ' LEDGERENTRIES.LIST loop above.
                            Dim Ledgers As Xml.XmlNodeList = Child.SelectNodes("ALLLEDGERENTRIES.LIST")
                            For Each Col As Xml.XmlNode In Ledgers

                                If Index = 0 Then
                                    Dim Ledgername As String = ""
                                    Dim Amount As String = ""
                                    Try

                                        Ledgername = Col.SelectSingleNode("LEDGERNAME").InnerText
                                        Amount = Col.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = Ledgername
                                    If Amount.Contains("-") Then
                                        If Amount.Contains("=") Then
                                            Dim bb() As String = Amount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = bb(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount.Replace("-", "")
                                        End If
                                    Else
                                        If Amount.Contains("=") Then
                                            Dim bb() As String = Amount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = bb(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount
                                        End If
                                    End If
                                Else

                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 6

                                    Catch ex As Exception

                                    End Try

                                    DGV_DisplayExt.Rows.Add()

                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = NewDate
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VchtypeElement
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VchnoElement
                                    Dim Ledgername As String = ""
                                    Dim Amount As String = ""
                                    Try
                                        Ledgername = Col.SelectSingleNode("LEDGERNAME").InnerText
                                        Amount = Col.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = Ledgername
                                    If Amount.Contains("-") Then
                                        If Amount.Contains("=") Then
                                            Dim bb() As String = Amount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = bb(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount.Replace("-", "")
                                        End If
                                    Else
                                        If Amount.Contains("=") Then
                                            Dim bb() As String = Amount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = bb(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount
                                        End If
                                    End If
                                End If
                                Index = Index + 1
                            Next
                        Catch ex As Exception

                        End Try

                        Try
                            ' Ledger lines nested in inventory entries are read from
                            ' ACCOUNTINGALLOCATIONS.LIST under each ALLINVENTORYENTRIES.LIST. They
                            ' are written with the same row and sign rules as the two lists above,
                            ' continuing the same Index.
                            Dim Ledger_AllInventories As Xml.XmlNodeList = Child.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                            For Each Col As Xml.XmlNode In Ledger_AllInventories

                                If Index = 0 Then
                                    Dim Ledgername As String = ""
                                    Dim Amount As String = ""
                                    Try
                                        Ledgername = Col.SelectSingleNode("LEDGERNAME").InnerText
                                        Amount = Col.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = Ledgername
                                    If Amount.Contains("-") Then
                                        If Amount.Contains("=") Then
                                            Dim bb() As String = Amount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = bb(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount.Replace("-", "")
                                        End If
                                    Else
                                        If Amount.Contains("=") Then
                                            Dim bb() As String = Amount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = bb(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount
                                        End If
                                    End If
                                Else

                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 6

                                    Catch ex As Exception

                                    End Try

                                    DGV_DisplayExt.Rows.Add()

                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = NewDate
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VchtypeElement
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VchnoElement
                                    Dim Ledgername As String = ""
                                    Dim Amount As String = ""
                                    Try
                                        Ledgername = Col.SelectSingleNode("LEDGERNAME").InnerText
                                        Amount = Col.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = Ledgername
                                    If Amount.Contains("-") Then
                                        If Amount.Contains("=") Then
                                            Dim bb() As String = Amount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = bb(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount.Replace("-", "")
                                        End If
                                    Else
                                        If Amount.Contains("=") Then
                                            Dim bb() As String = Amount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = bb(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount
                                        End If
                                    End If

                                End If
                                Index = Index + 1
                            Next
                        Catch ex As Exception

                        End Try

                    Next Child
                Catch ex As Exception

                End Try

            Next
            ' This pass runs once over the rows of all ledgers. Column 4 first loses any remaining
            ' "-", then both amount columns keep only digits and "."; for example, "₹ 1,500.00"
            ' becomes "1500.00".
            Try
                'Negative Values
                For i = 0 To DGV_DisplayExt.Rows.Count - 1 Step 1
                    'DEBIT
                    If DGV_DisplayExt.Rows(i).Cells(4).Value IsNot Nothing Then
                        DGV_DisplayExt.Rows(i).Cells(4).Value = DGV_DisplayExt.Rows(i).Cells(4).Value.ToString().Replace("-", "")

                        Dim amt1 As String = DGV_DisplayExt.Rows(i).Cells(4).Value

                        ' A String compared with Nothing is also equal when it is "", so empty
                        ' amounts skip the filter and are written back unchanged.
                        If amt1 <> Nothing Then
                            Dim str As String = amt1 'temporary variable name
                            ' Looping over str while amt1 shrinks works because strings are
                            ' immutable. Replace returns a new string and str keeps its original
                            ' characters, so each unwanted character is removed everywhere on
                            ' first sight, and later sightings find nothing left.
                            For Each c As Char In str
                                Select Case c
                                    Case "0"c To "9"c, "."c
                                        ' do nothing
                                    Case Else
                                        amt1 = amt1.Replace(c, String.Empty)
                                End Select

                            Next
                        End If
                        DGV_DisplayExt.Rows(i).Cells(4).Value = amt1

                    End If
                    'CREDIT

                    If DGV_DisplayExt.Rows(i).Cells(5).Value IsNot Nothing Then

                        Dim amt2 As String = DGV_DisplayExt.Rows(i).Cells(5).Value

                        If amt2 <> Nothing Then
                            Dim str1 As String = amt2 'temporary variable name

                            For Each c As Char In str1
                                Select Case c
                                    Case "0"c To "9"c, "."c
                                        ' do nothing
                                    Case Else
                                        amt2 = amt2.Replace(c, String.Empty)
                                End Select

                            Next
                        End If
                        DGV_DisplayExt.Rows(i).Cells(5).Value = amt2
                    End If
                Next
            Catch ex As Exception

            End Try
            ' These alignments affect only the grid display. The sheet's alignment is set
            ' separately after the paste.
            DGV_DisplayExt.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_DisplayExt.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            ' GFName is set before either sheet path, so it holds this report's name on both the
            ' empty exit and the filled exit.
            GFName = "InterestAndLateFee"

            ' With no rows at all, a sheet is still added saying "No Records Found", and the
            ' method returns at once. The temp-file cleanup, EmpRow and the AutoFilter at the end
            ' are therefore skipped.
            If DGV_DisplayExt.RowCount = 0 Then
                EndProgressBar()

                Try

                    ' Worksheets.Add with Before omitted and After set to the active sheet inserts
                    ' the new sheet right after it. Excel makes the new sheet active, which all
                    ' the following ActiveSheet calls depend on.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))


                    Dim sheet1 As String = "InterestAndLateFee"

                    Try

                        ' The sheet is named "Vch_" plus whatever ListOfSheetNames returns for the
                        ' report name. If renaming throws, the sheet keeps Excel's default name
                        ' and the run goes on.
                        SheetFileName = ListOfSheetNames(sheet1)
                        Globals.ThisAddIn.Application.ActiveSheet.name = ("Vch_" & SheetFileName)

                    Catch ex As Exception

                    End Try


                    ' The whole sheet is selected, so the Bold setting below applies to every cell
                    ' of the sheet, not only A1.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()


                    Globals.ThisAddIn.Application.Selection.ClearContents()

                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()


                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                Catch ex As Exception

                End Try
                Exit Sub

            End If

            ' This is the same insertion as the empty case: the new sheet goes right after the
            ' active one and becomes the target of every ActiveSheet call that follows.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim sheet As String = "InterestAndLateFee"

            Try
                SheetFileName = ListOfSheetNames(sheet)
                Globals.ThisAddIn.Application.ActiveSheet.name = ("Vch_" & SheetFileName)

            Catch ex As Exception

            End Try

            Try
                Delimiters()
            Catch ex As Exception

            End Try
            ' Grid header texts go to row 1, one sheet column per grid column, with grid column i
            ' going to sheet column i + 1.
            For i = 0 To DGV_DisplayExt.Columns.Count - 1 Step 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = DGV_DisplayExt.Columns(i).HeaderText.ToString()

            Next
            Dim obj_excel As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value

            With obj_excel
                .Range("A1", misValue).EntireRow.Font.Bold = True


                ' Copying without header text keeps the headers from appearing twice, since row 1
                ' already holds them. Whatever the user had on the clipboard is replaced by this
                ' copy.
                DGV_DisplayExt.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText

                DGV_DisplayExt.SelectAll()
                ' GetClipboardContent gives the selected cells as tab-separated Unicode text, one
                ' line per row. Pasting it at A3 lets Excel split it back into cells and leaves
                ' row 2 blank between the headers and the data.
                Dim DataStr As String = TryCast(DGV_DisplayExt.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(DataStr, TextDataFormat.UnicodeText)
                Globals.ThisAddIn.Application.ActiveSheet.Range("A3").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Paste()
            End With

            releaseObject1(obj_excel)

            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            ' Top and left alignment are set on the used range first. The header row and single
            ' columns get their own alignment afterwards, which overrides this.
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

            ' Selecting row 2 before setting FreezePanes freezes everything above it, which here
            ' is just the header row.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            ' After AutoFit, columns wider than 80 are capped at 80 and set to wrap, so long
            ' ledger names or narrations grow taller instead of wider.
            For iCol As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count() - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, iCol + 1).entirecolumn.select
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, iCol + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, iCol + 1).select

            Next
            Try
                ' Column A ends up right-aligned because this runs after the left alignment set
                ' above. Columns D, E and F, which hold the voucher number and the two amounts,
                ' are right-aligned too.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 1).select
            Catch ex As Exception

            End Try


            Try
                ' Sheet columns E and F hold grid columns 4 and 5, the two amount columns, so the
                ' Comma style is applied only to amounts.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.select
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            EndProgressBar()

            Try
                ' The fallback file is deleted only on this path, after a non-empty export. After
                ' an empty result or an error, it stays on disk until a later run reaches this
                ' point.
                If File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then

                    File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")

                End If
            Catch ex As Exception

            End Try
            FreezeHeaderRow()
            Try
                HormoniseColName()
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
        Catch ex As Exception
            ' If any step above throws, the two application flags are switched back on, and the
            ' method carries on to EmpRow and the AutoFilter below.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
        Try

            EmpRow()
        Catch ex As Exception

        End Try

        Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            ' Calling AutoFilter on the selected A1 toggles Excel's filter buttons on the data
            ' region around it, which on this freshly added sheet turns them on.
            Globals.ThisAddIn.Application.Selection.AutoFilter
        Catch ex As Exception

        End Try
    End Sub


End Class
