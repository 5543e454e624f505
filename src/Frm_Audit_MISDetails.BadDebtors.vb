' Pulls the vouchers of every ledger named in Ary_BadDebtorsLedgers and writes them to a new Excel
' worksheet, one row per ledger entry. For each name, BadDebtors escapes the text, stores an XML
' export request in the shared GlobalVariable1.RequestXML and then calls
' GlobalVariable1.Response_TallyRequest, so that field must be set before that call. The reply has
' some characters replaced, is loaded as XML, and each voucher is read into DGV_DisplayExt, which
' gathers the rows for all ledgers. Once every ledger is read, the amount columns are reduced to
' digits and points, and the grid is copied through the clipboard onto a sheet added after the
' active one. If the grid is empty, that sheet only says "No Records Found". The form field Ledger
' carries the current name through the loop, and a temporary XML file under pfFolderPath may be
' used for loading and is deleted at the end.
Imports System.Drawing.Text
Imports System.Data.Sql
Imports System.Data.SqlClient
Imports Microsoft.Office.Interop
Imports System.IO
Imports Microsoft.Office
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.TextBox
Imports Microsoft.Office.Interop.Excel
Imports System.Management
Imports System.Xml
Imports System.Text.RegularExpressions

Partial Public Class Frm_Audit_MISDetails
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the whole extraction for the ledger names in Ary_BadDebtorsLedgers and returns nothing;
    ''' what it produces is the grid contents and a new worksheet. Each ledger is handled on its
    ''' own, so a ledger that returns no reply or unreadable XML adds no rows and the run moves on.
    ''' The exception is a failure while the request is built or sent, which stops the whole run.
    ''' </summary>
    Private Sub BadDebtors()

        ' Screen redraws and Excel prompts are turned off while the sheet is built. The shown code
        ' turns them back on only in the failure paths (the connection error and the outer Catch),
        ' not at the end of a normal run.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' The data source is detached before Rows.Clear, because a DataGridView that is bound to a
        ' data source does not allow its Rows collection to be cleared or added to. The manual
        ' Rows.Add and ColumnCount calls later rely on this.
        DGV_DisplayExt.DataSource = Nothing
        DGV_DisplayExt.Rows.Clear()
        Try
            GlobalVariable1.StartProgressBar1()
            Dim Result As String = Nothing
            Dim xml As Xml.XmlDocument = Nothing
            ' The shared request text is emptied before the loop, so it is Nothing for the first
            ' ledger until one of the radio-button branches below sets it.
            GlobalVariable1.RequestXML = Nothing
            ' Ledger is a form field, not a local variable, so it keeps the escaped form of the
            ' last ledger after the loop. It is also the name shown in the progress message.
            For Each LedgerItem As Object In Ary_BadDebtorsLedgers
                Ledger = LedgerItem.ToString()
                ' Each check below runs in turn, so every listed character found is rewritten. The
                ' name is placed inside XML, so a raw "&" would make the request unreadable to the
                ' server; "&amp;" is the escaped form.
                If Ledger.Contains("&") Then
                    Try
                        Ledger = Ledger.Replace("&", "&amp;")
                    Catch ex As Exception
                    End Try
                End If
                ' Double quotes are dropped, not escaped, because the name is placed between
                ' literal quote marks inside CHILDOF. A name such as A"B is sent as AB, so a quote
                ' in the name cannot end the quoted string early.
                If Ledger.Contains("""") Then
                    Try
                        Ledger = Ledger.Replace("""", "")
                    Catch ex As Exception
                    End Try
                End If
                ' Each accented letter from here on becomes a numeric character reference. This
                ' happens after the "&" step, so the "&" that starts "&#194;" is not turned into
                ' "&amp;#194;". Moving any of these blocks above the "&" replacement would
                ' double-escape them.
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
                ' The lowercase letters follow the same pattern as the uppercase ones above. Only
                ' this fixed set of twenty-six letters is escaped; any other non-ASCII character
                ' is sent as it is.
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
                ' This Try covers building the request, sending it and repairing the reply. An
                ' exception escaping from it goes to the Catch below, which ends the whole run.
                Try
                    ' Both radio-button branches build the same request text. The date range runs
                    ' from 1 April of the year in gReMinVal to 31 March of the year in gReMaxVal,
                    ' and the collection is limited to vouchers that are children of the quoted,
                    ' escaped ledger name. If neither option is checked, RequestXML keeps whatever
                    ' value it had before this ledger.
                    If Rb_TallyGateway.Checked = True Then
                        GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>Vouchers of Party</ID></HEADER><BODY><DESC><STATICVARIABLES><EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=""Date"">""01/04/" & GlobalVariable1.gReMinVal & """</SVFROMDATE><SVTODATE TYPE=""Date"">""31/03/" & GlobalVariable1.gReMaxVal & """</SVTODATE></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No""><TYPE>VOUCHERS:LEDGER</TYPE><CHILDOF>""" & Ledger & """</CHILDOF><FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                    ElseIf Rb_Custom.Checked = True Then
                        GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>Vouchers of Party</ID></HEADER><BODY><DESC><STATICVARIABLES><EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=""Date"">""01/04/" & GlobalVariable1.gReMinVal & """</SVFROMDATE><SVTODATE TYPE=""Date"">""31/03/" & GlobalVariable1.gReMaxVal & """</SVTODATE></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No""><TYPE>VOUCHERS:LEDGER</TYPE><CHILDOF>""" & Ledger & """</CHILDOF><FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                    End If
                    ' Result is cleared before the call, so a call that throws cannot leave the
                    ' previous ledger's reply in place.
                    Result = Nothing
                    Result = GlobalVariable1.Response_TallyRequest()
                    Try
                        If Ledger.Contains("&#194;") Then
                            Try
                                Result = Result.Replace("?", "Â")
                            Catch ex As Exception
                            End Try
                            Try
                                Result = Result.Replace("�", "Â")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#264;") Then
                            Try
                                Result = Result.Replace("?", "Ĉ")
                            Catch ex As Exception
                            End Try
                            Try
                                Result = Result.Replace("�", "Ĉ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#202;") Then
                            Try
                                Result = Result.Replace("?", "Ê")
                            Catch ex As Exception
                            End Try
                            Try
                                Result = Result.Replace("�", "Ê")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#284;") Then
                            Try
                                Result = Result.Replace("?", "Ĝ")
                            Catch ex As Exception
                            End Try
                            Try
                                Result = Result.Replace("�", "Ĝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#292;") Then
                            Try
                                Result = Result.Replace("?", "Ĥ")
                            Catch ex As Exception
                            End Try
                            Try
                                Result = Result.Replace("�", "Ĥ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#206;") Then
                            Try
                                Result = Result.Replace("?", "Î")
                            Catch ex As Exception
                            End Try
                            Try
                                Result = Result.Replace("�", "Î")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#308;") Then
                            Try
                                Result = Result.Replace("?", "Ĵ")
                            Catch ex As Exception
                            End Try
                            Try
                                Result = Result.Replace("�", "Ĵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#212;") Then
                            Try
                                Result = Result.Replace("?", "Ô")
                            Catch ex As Exception
                            End Try
                            Try
                                Result = Result.Replace("�", "Ô")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#348;") Then
                            Try
                                Result = Result.Replace("?", "Ŝ")
                            Catch ex As Exception
                            End Try
                            Try
                                Result = Result.Replace("�", "Ŝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#219;") Then
                            Try
                                Result = Result.Replace("?", "Û")
                            Catch ex As Exception
                            End Try
                            Try
                                Result = Result.Replace("�", "Û")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#372;") Then
                            Try
                                Result = Result.Replace("?", "Ŵ")
                            Catch ex As Exception
                            End Try
                            Try
                                Result = Result.Replace("�", "Ŵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#374;") Then
                            Try
                                Result = Result.Replace("?", "Ŷ")
                            Catch ex As Exception
                            End Try
                            Try
                                Result = Result.Replace("�", "Ŷ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#7824;") Then
                            Try
                                Result = Result.Replace("?", "Ẑ")
                            Catch ex As Exception
                            End Try
                            Try
                                Result = Result.Replace("�", "Ẑ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#226;") Then
                            Try
                                Result = Result.Replace("?", "â")
                            Catch ex As Exception
                            End Try
                            Try
                                Result = Result.Replace("�", "â")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#265;") Then
                            Try
                                Result = Result.Replace("?", "ĉ")
                            Catch ex As Exception
                            End Try
                            Try
                                Result = Result.Replace("�", "ĉ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#234;") Then
                            Try
                                Result = Result.Replace("?", "ê")
                            Catch ex As Exception
                            End Try
                            Try
                                Result = Result.Replace("�", "ê")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#285;") Then
                            Try
                                Result = Result.Replace("?", "ĝ")
                            Catch ex As Exception
                            End Try
                            Try
                                Result = Result.Replace("�", "ĝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#293;") Then
                            Try
                                Result = Result.Replace("?", "ĥ")
                            Catch ex As Exception
                            End Try
                            Try
                                Result = Result.Replace("�", "ĥ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#238;") Then
                            Try
                                Result = Result.Replace("?", "î")
                            Catch ex As Exception
                            End Try
                            Try
                                Result = Result.Replace("�", "î")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#309;") Then
                            Try
                                Result = Result.Replace("?", "ĵ")
                            Catch ex As Exception
                            End Try
                            Try
                                Result = Result.Replace("�", "ĵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#244;") Then
                            Try
                                Result = Result.Replace("?", "ô")
                            Catch ex As Exception
                            End Try
                            Try
                                Result = Result.Replace("�", "ô")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#349;") Then
                            Try
                                Result = Result.Replace("?", "ŝ")
                            Catch ex As Exception
                            End Try
                            Try
                                Result = Result.Replace("�", "ŝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#251;") Then
                            Try
                                Result = Result.Replace("?", "û")
                            Catch ex As Exception
                            End Try
                            Try
                                Result = Result.Replace("�", "û")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#373;") Then
                            Try
                                Result = Result.Replace("?", "ŵ")
                            Catch ex As Exception
                            End Try
                            Try
                                Result = Result.Replace("�", "ŵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#375;") Then
                            Try
                                Result = Result.Replace("?", "ŷ")
                            Catch ex As Exception
                            End Try
                            Try
                                Result = Result.Replace("�", "ŷ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#7825;") Then
                            Try
                                Result = Result.Replace("?", "ẑ")
                            Catch ex As Exception
                            End Try
                            Try
                                Result = Result.Replace("�", "ẑ")
                            Catch ex As Exception
                            End Try
                        Else
                            ' When no escaped letter is present, every "?" in the reply is simply
                            ' removed. If Result is Nothing, this line throws; the Catch just
                            ' below swallows the error, Result stays Nothing, and the check after
                            ' the loop body then skips the ledger.
                            Result = Result.Replace("?", "")
                        End If
                    Catch ex As Exception
                    End Try
                    ' HttpReplace is called after each reply, and again just after this Try. Its
                    ' errors are ignored in both places, so a failure there never stops the run.
                    Try
                        GlobalVariable1.HttpReplace()
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    ' This is reached only by an exception from building or sending the request.
                    ' It shuts the progress bar and shows the message, then Exit Sub leaves the
                    ' whole method. Ledgers not yet read are skipped, and so are the sheet output,
                    ' the temporary-file cleanup, EmpRow and AutoFilter.
                    GlobalVariable1.EndProgressBar()
                    MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try
            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception
            End Try
            ' This still runs inside the ledger loop, so the progress bar is ended and the
            ' extraction message is shown once per ledger. Ledger holds the escaped text here, so
            ' a name containing "&" appears with "&amp;" in the message.
            GlobalVariable1.EndProgressBar()
                WINCER_PF.processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")
                ' VB compares a Nothing string equal to "", so an empty response also counts.
                ' Such a ledger is skipped and the run moves on to the next ledger in the list.
                If Result = Nothing Then
                    GlobalVariable1.EndProgressBar()
                    Continue For
                End If
                ' Encoded line breaks are removed as whole tokens. "&#13;&#10;" comes first among
                ' the alternatives, so a CR-LF pair is matched as one token. With the single forms
                ' first it would still be removed, only in two steps. Any error leaves Result as
                ' it was.
                Try
                    Dim input As String = Result
                    ' Encoded line breaks and &quot; entities from narrations are removed before
                    ' loading.
                    Dim pattern As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    Dim replacement As String = ""

                    Dim result2 As String = pattern.Replace(input, replacement)
                    Result = result2
                Catch ex As Exception
                End Try
                Try
                ' Chr(5) is a control character that XML 1.0 does not allow, so XmlDocument.Load
                ' would reject the reply. Replacing it with a space keeps the text the same length
                ' and lets the parse go ahead.
                Result = Result.Replace(Chr(5), " ")
            Catch ex As Exception
                End Try
                ' This Try wraps the loading and every voucher of the current ledger. An exception
                ' that is not caught deeper down ends the current ledger's remaining vouchers
                ' quietly, keeps the rows already added, and moves on to the next ledger.
                Try
                    Dim xml_Node As XmlNode
                    ' A fresh document is created for each ledger, so no nodes carry over from the
                    ' previous reply.
                    xml = New Xml.XmlDocument
                Try
                    ' If the reply string does not parse, the fallback passes the raw reply to
                    ' GetNewXMLFile and then loads the fixed file path under pfFolderPath. If that
                    ' second load also fails, the exception goes to the outer Catch and the ledger
                    ' is skipped.
                    xml.Load(New System.IO.StringReader(Result))
                Catch ex As Exception
                    GetNewXMLFile(Result)
                    xml.Load(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try
                    Dim xNode As XmlNodeList
                    ' The XPath is absolute, so vouchers are found only when the root element is
                    ' ENVELOPE with BODY/DATA/COLLECTION below it. Any other layout gives an empty
                    ' list and no rows for this ledger.
                    xNode = xml.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")
                    For Each xml_Node In xNode
                        Dim Vch_Date As String = ""
                        Dim Vch_VchType As String = ""
                        Dim Vch_Number As String = ""
                        Dim Vch_ConvertedDate As String = Nothing
                        ' The three reads run in order inside one Try. If DATE is missing,
                        ' SelectSingleNode returns Nothing and InnerText throws, so the voucher
                        ' type and number also stay "". A missing VOUCHERTYPENAME leaves only the
                        ' number empty.
                        Try
                        Vch_Date = xml_Node.SelectSingleNode("DATE").InnerText
                        Vch_VchType = xml_Node.SelectSingleNode("VOUCHERTYPENAME").InnerText
                        Vch_Number = xml_Node.SelectSingleNode("VOUCHERNUMBER").InnerText
                    Catch ex As Exception
                    End Try
                        Try
                        ' Expects the date as yyyyMMdd. Substring(6,2) gives the day,
                        ' Substring(4,2) the month and Substring(0,4) the year. The result is
                        ' "dd", then the text getMonthName returns for that two-digit month, then
                        ' "yyyy". The CDate value is written over straight away, so the first line
                        ' only checks whether the date parses; both paths build the same text.
                        If Vch_Date IsNot Nothing AndAlso Vch_Date <> "" Then
                            Vch_ConvertedDate = CDate(Vch_Date.Substring(6, 2) & "/" & Vch_Date.Substring(4, 2) & "/" & Vch_Date.Substring(0, 4))
                            Vch_ConvertedDate = Vch_Date.Substring(6, 2) & " " & getMonthName((Vch_Date.Substring(4, 2))) & " " & Vch_Date.Substring(0, 4)
                        End If
                    Catch ex As Exception
                        ' If the date is shorter than eight characters, Substring throws again
                        ' here. That exception leaves this Catch and ends the current ledger's
                        ' remaining vouchers at the ledger-level Catch.
                        Vch_ConvertedDate = Vch_Date.Substring(6, 2) & " " & getMonthName((Vch_Date.Substring(4, 2))) & " " & Vch_Date.Substring(0, 4)
                        End Try
                        Try
                        ' ColumnCount is set to six before every added row. This makes sure the
                        ' grid has the six columns that the Cells(0) to Cells(5) writes below use,
                        ' even on the first row after the clear.
                        DGV_DisplayExt.Refresh()
                        DGV_DisplayExt.ColumnCount = 6
                    Catch ex As Exception
                    End Try
                        ' The first row of the voucher is added here with its date (column 0),
                        ' voucher type (column 2) and number (column 3). Column 1 and the amount
                        ' columns are filled in by whichever ledger entry comes first below.
                        DGV_DisplayExt.Rows.Add()
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = Vch_ConvertedDate
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = Vch_VchType
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = Vch_Number
                        '---------------------------------------------------------------------------------LEDGERENTRIES.LIST------------------------------------------------------------
                        Dim AllLedgerBillName As XmlNodeList
                        ' i counts the entries of this voucher across all three lists below and is
                        ' not reset between them. Only the very first entry, from whichever list
                        ' has one, fills the row added above. Each later entry adds its own row
                        ' that repeats the date, type and number. A voucher with no entries keeps
                        ' a single row with empty name and amount cells.
                        Dim i As Integer = 0
                        AllLedgerBillName = xml_Node.SelectNodes("LEDGERENTRIES.LIST")
                        For Each XMLNode_Name As XmlNode In AllLedgerBillName
                            If i = 0 Then
                                Dim LedgerBillName As String = ""
                                Dim LedgerAmount As String = ""
                                Try
                                    LedgerBillName = XMLNode_Name.SelectSingleNode("LEDGERNAME").InnerText
                                    LedgerAmount = XMLNode_Name.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerBillName
                                ' The sign decides the column. An amount containing "-" goes to
                                ' column 4 with the minus removed, and any other amount goes to
                                ' column 5. For example, "-1500.00" becomes "1500.00" in column 4,
                                ' and "1500.00" stays as it is in column 5.
                                If LedgerAmount.Contains("-") Then
                                    If LedgerAmount.Contains("=") Then
                                        ' When the amount holds "=", only the text after the first
                                        ' "=" is kept and the rupee prefix is stripped. For "X =
                                        ' -₹ 800.00", a(1) is " -₹ 800.00" and becomes " 800.00".
                                        ' The leading space is removed later by the digit filter.
                                        ' Text after a second "=" is dropped.
                                        Dim a As String() = LedgerAmount.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = a(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = LedgerAmount.Replace("-", "")
                                    End If
                                Else
                                    If LedgerAmount.Contains("=") Then
                                        Dim a As String() = LedgerAmount.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = a(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = LedgerAmount
                                    End If
                                End If
                            Else
                                ' Every entry after the first gets a new row, so one voucher with
                                ' three entries shows three rows that share the same date, type
                                ' and number.
                                Try
                                    DGV_DisplayExt.Refresh()
                                    DGV_DisplayExt.ColumnCount = 6
                                Catch ex As Exception
                                End Try
                                DGV_DisplayExt.Rows.Add()
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = Vch_ConvertedDate
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = Vch_VchType
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = Vch_Number

                                Dim LedgerBillName As String = ""
                                Dim LedgerAmount As String = ""
                                Try
                                    LedgerBillName = XMLNode_Name.SelectSingleNode("LEDGERNAME").InnerText
                                    LedgerAmount = XMLNode_Name.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerBillName
                                ' This repeats the sign and "=" rules used for the first entry,
                                ' but writes to the row just added.
                                If LedgerAmount.Contains("-") Then
                                    If LedgerAmount.Contains("=") Then
                                        Dim a As String() = LedgerAmount.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = a(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = LedgerAmount.Replace("-", "")
                                    End If
                                Else
                                    If LedgerAmount.Contains("=") Then
                                        Dim a As String() = LedgerAmount.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = a(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = LedgerAmount
                                    End If
                                End If
                            End If

                            i += 1
                        Next
                        Try
                            Dim AllLedgerEntries_List As XmlNodeList
                            ' ALLLEDGERENTRIES.LIST entries are handled the same way and keep
                            ' counting with the same i. The i = 0 branch is reached only when the
                            ' voucher had no LEDGERENTRIES.LIST entries.
                            AllLedgerEntries_List = xml_Node.SelectNodes("ALLLEDGERENTRIES.LIST")
                            For Each XMLNode_Name As XmlNode In AllLedgerEntries_List
                                ' When i is still zero, the first entry fills the empty name and
                                ' amount cells of the voucher's first row instead of adding a new
                                ' row.
                                If i = 0 Then
                                    Dim LedgerBillName As String = ""
                                    Dim LedgerAmount As String = ""
                                    Try
                                        LedgerBillName = XMLNode_Name.SelectSingleNode("LEDGERNAME").InnerText
                                        LedgerAmount = XMLNode_Name.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerBillName
                                    If LedgerAmount.Contains("-") Then
                                        If LedgerAmount.Contains("=") Then
                                            Dim a As String() = LedgerAmount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = a(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = LedgerAmount.Replace("-", "")
                                        End If
                                    Else
                                        If LedgerAmount.Contains("=") Then
                                            Dim a As String() = LedgerAmount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = a(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = LedgerAmount
                                        End If
                                    End If
                                Else
                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 6
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows.Add()
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = Vch_ConvertedDate
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = Vch_VchType
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = Vch_Number

                                    Dim LedgerBillName As String = ""
                                    Dim LedgerAmount As String = ""
                                    Try
                                        LedgerBillName = XMLNode_Name.SelectSingleNode("LEDGERNAME").InnerText
                                        LedgerAmount = XMLNode_Name.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerBillName
                                    If LedgerAmount.Contains("-") Then
                                        If LedgerAmount.Contains("=") Then
                                            Dim a As String() = LedgerAmount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = a(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = LedgerAmount.Replace("-", "")
                                        End If
                                    Else
                                        If LedgerAmount.Contains("=") Then
                                            Dim a As String() = LedgerAmount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = a(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = LedgerAmount
                                        End If
                                    End If
                                End If
                                i += 1
                            Next
                        Catch ex As Exception

                        End Try

                        '---------------------------------------------------------------------------------ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST-------------------------------------------
                        Try
                        Dim AllinventoryList As XmlNodeList
                        ' The path is relative to the voucher node, so only allocations inside
                        ' that voucher's ALLINVENTORYENTRIES.LIST elements are read.
                        AllinventoryList = xml_Node.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                        For Each XMLNode_Name As XmlNode In AllinventoryList
                            If i = 0 Then
                                Dim LedgerBillName As String = ""
                                Dim LedgerAmount As String = ""
                                Try
                                    LedgerBillName = XMLNode_Name.SelectSingleNode("LEDGERNAME").InnerText
                                    LedgerAmount = XMLNode_Name.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                ' With i at zero, this allocation is the voucher's first entry of
                                ' any kind and uses the row added for the voucher.
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerBillName
                                If LedgerAmount.Contains("-") Then
                                    If LedgerAmount.Contains("=") Then
                                        Dim a As String() = LedgerAmount.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = a(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = LedgerAmount.Replace("-", "")
                                    End If
                                Else
                                    If LedgerAmount.Contains("=") Then
                                        Dim a As String() = LedgerAmount.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = a(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = LedgerAmount
                                    End If
                                End If
                            Else
                                Try
                                    DGV_DisplayExt.Refresh()
                                    DGV_DisplayExt.ColumnCount = 6
                                Catch ex As Exception
                                End Try
                                ' Later allocations each get a new row that repeats the voucher's
                                ' date, type and number, like the other two lists.
                                DGV_DisplayExt.Rows.Add()
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = Vch_ConvertedDate
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = Vch_VchType
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = Vch_Number

                                Dim LedgerBillName As String = ""
                                Dim LedgerAmount As String = ""
                                Try
                                    LedgerBillName = XMLNode_Name.SelectSingleNode("LEDGERNAME").InnerText
                                    LedgerAmount = XMLNode_Name.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerBillName
                                If LedgerAmount.Contains("-") Then
                                    If LedgerAmount.Contains("=") Then
                                        Dim a As String() = LedgerAmount.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = a(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = LedgerAmount.Replace("-", "")
                                    End If
                                Else
                                    If LedgerAmount.Contains("=") Then
                                        Dim a As String() = LedgerAmount.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = a(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = LedgerAmount
                                    End If
                                End If
                            End If
                            i += 1
                        Next
                    Catch ex As Exception
                    End Try
                Next
            Catch ex As Exception
            End Try
            Next

            ' Cleans both amount columns after every ledger has been read. Each cell is reduced to
            ' digits and decimal points only, so commas, spaces, currency signs and letters are
            ' all removed. For example, " 1,500.00 Dr" becomes "1500.00". An error anywhere in
            ' this Try stops the cleaning of the rows that are left.
            Try
                For i As Integer = 0 To DGV_DisplayExt.Rows.Count - 1 Step 1
                    If DGV_DisplayExt.Rows(i).Cells(4).Value IsNot Nothing Then
                        Dim strNumber As String = Nothing
                        Dim strTemp As String = Nothing
                        ' Column 4 has every "-" removed first. The filter below would drop it
                        ' anyway, since "-" is not among the kept characters.
                        DGV_DisplayExt.Rows(i).Cells(4).Value = DGV_DisplayExt.Rows(i).Cells(4).Value.ToString().Replace("-", "")
                        strNumber = DGV_DisplayExt.Rows(i).Cells(4).Value
                        ' Comparing a String with Nothing treats "" as equal, so an empty cell is
                        ' written back as it is.
                        If strNumber <> Nothing Then
                            strTemp = strNumber
                            ' strTemp holds the original text, so the loop visits every original
                            ' character, including ones already removed by an earlier Replace.
                            ' Replace removes every copy of a character, so a repeated visit
                            ' changes nothing.
                            For Each chrTemp In strTemp
                                Select Case chrTemp
                                    ' In VB a Case never falls through, so these empty Case lines
                                    ' keep the point and the ten digits. Only Case Else removes a
                                    ' character.
                                    Case "."
                                    Case "0"
                                    Case "1"
                                    Case "2"
                                    Case "3"
                                    Case "4"
                                    Case "5"
                                    Case "6"
                                    Case "7"
                                    Case "8"
                                    Case "9"
                                    Case Else
                                        strNumber = strNumber.Replace(chrTemp, String.Empty)
                                End Select
                            Next
                        End If
                        DGV_DisplayExt.Rows(i).Cells(4).Value = strNumber
                    End If
                    ' Column 5 gets the same digit-and-point filter. It has no separate "-" step,
                    ' because its values came from amounts without a minus sign.
                    If DGV_DisplayExt.Rows(i).Cells(5).Value IsNot Nothing Then
                        Dim strNumber As String = Nothing
                        Dim strTemp As String = Nothing
                        strNumber = DGV_DisplayExt.Rows(i).Cells(5).Value
                        If strNumber <> Nothing Then
                            strTemp = strNumber
                            For Each chrTemp In strTemp
                                Select Case chrTemp
                                    Case "."
                                    Case "0"
                                    Case "1"
                                    Case "2"
                                    Case "3"
                                    Case "4"
                                    Case "5"
                                    Case "6"
                                    Case "7"
                                    Case "8"
                                    Case "9"
                                    Case Else
                                        strNumber = strNumber.Replace(chrTemp, String.Empty)
                                End Select
                            Next
                        End If
                        DGV_DisplayExt.Rows(i).Cells(5).Value = strNumber
                    End If
                Next
            Catch ex As Exception
            End Try
            ' Right-aligns the two amount columns in the grid itself. The worksheet alignment is
            ' set separately below.
            DGV_DisplayExt.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_DisplayExt.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            ' GFName is set to "BadDebtors" before either output branch, so it is set whether or
            ' not any rows were found.
            GlobalVariable1.GFName = "BadDebtors"
            ' No rows across all ledgers produces a sheet that says "No Records Found" instead of
            ' a table.
            If DGV_DisplayExt.RowCount = 0 Then
                GlobalVariable1.EndProgressBar()
                Try
                    ' The first argument (Before) is left out and the second is the active sheet,
                    ' so the new sheet goes right after it and becomes the active sheet that the
                    ' later ActiveSheet calls use.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                    Dim SheetName = "BadDebtors"
                Try
                    ' The sheet name is "Vch_" followed by what ListOfSheetNames returns for
                    ' "BadDebtors". If that call or the rename throws, the sheet keeps the name
                    ' Excel gave it.
                    SheetFileName = GlobalVariable1.ListOfSheetNames(SheetName)
                    Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
                Catch ex As Exception
                End Try
                ' A1:XFD1048576 is the full grid of a modern worksheet, so this clears all
                ' contents of the new sheet before the message is written.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    ' Both Exit Sub lines leave the method early. The temporary-file cleanup,
                    ' FreezeHeaderRow, HormoniseColName, EmpRow and AutoFilter are skipped in this
                    ' case.
                    Exit Sub
                Catch ex As Exception
                End Try
                Exit Sub
            Else
                ' With rows present, the new sheet is added after the active sheet and named in
                ' the same way as in the empty case.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim SheetName = "BadDebtors"
            Try
                SheetFileName = GlobalVariable1.ListOfSheetNames(SheetName)
                Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
            Catch ex As Exception
            End Try
            Try
                GlobalVariable1.Delimiters()
        Catch ex As Exception
        End Try
            ' Writes each grid column's header text into row 1. The data is pasted from row 3, so
            ' row 2 stays blank.
            For j As Integer = 0 To DGV_DisplayExt.Columns.Count - 1 Step 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1) = DGV_DisplayExt.Columns(j).HeaderText.ToString()
                Next
            Dim cellRange As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim missing As Object = Type.Missing
            With cellRange
                .Range("A1", missing).EntireRow.Font.Bold = True
                ' The grid is copied without its headers as Unicode text, in which cells are split
                ' by tabs and rows by line breaks. Excel splits that text into cells when it is
                ' pasted at A3. This replaces whatever was on the system clipboard before.
                DGV_DisplayExt.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_DisplayExt.SelectAll()
                ' GetClipboardContent covers only the selected cells, which is why SelectAll comes
                ' first. If nothing were selected, it would return Nothing and GetData would
                ' throw.
                Dim strdata As String = TryCast(DGV_DisplayExt.GetClipboardContent.GetData(DataFormats.UnicodeText), String)
                System.Windows.Forms.Clipboard.SetText(strdata, TextDataFormat.UnicodeText)

                Globals.ThisAddIn.Application.ActiveSheet.Range("A3").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Paste()
            End With
            releaseObject1(cellRange)

            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            ' Row 2 is selected before FreezePanes, so the panes freeze above it and row 1 stays
            ' visible while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit


            ' The loop variable called row actually steps through column indexes 0 to UsedRange
            ' column count minus 1. Any column wider than 80 after autofit is capped at 80 and set
            ' to wrap its text.
            For row As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, row + 1).entirecolumn.select
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, row + 1).entirecolumn.WrapText = True
                End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, row + 1).select
            Next
            Try
                ' The right alignment of columns A, D, E and F is applied after the left alignment
                ' set earlier, so it overrides it. Column A ends right-aligned even though an
                ' earlier line set it to the left.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 1).select
            Catch ex As Exception
            End Try

            Try
                ' Sheet columns E and F hold grid columns 4 and 5, the two amount columns, and get
                ' the built-in Comma number style.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            End If
            GlobalVariable1.EndProgressBar()

            Try
                ' Deletes the fixed-path XML file that the load fallback reads, if one is present,
                ' so a later run never loads a file left behind by an earlier one. Any error while
                ' deleting is ignored.
                If System.IO.File.Exists(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") = True Then
                    System.IO.File.Delete(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try
            ' FreezeHeaderRow is called outside any Try here. If it throws, the outer Catch is
            ' reached and HormoniseColName is skipped.
            GlobalVariable1.FreezeHeaderRow()
            Try
                GlobalVariable1.HormoniseColName()
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
        Catch ex As Exception
            ' This outer Catch is the only place where a general failure turns screen updating and
            ' alerts back on. After it, the method goes on to EmpRow and AutoFilter.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
        Try
            ' EmpRow and the AutoFilter toggle run after both a normal finish and an outer
            ' failure. They do not run after the early exits for a connection error or an empty
            ' result.
            Call EmpRow()
        Catch ex As Exception
        End Try
        Try
            ' Called without arguments, AutoFilter toggles filter arrows on the region around A1.
            ' If that region already has a filter, this call removes it.
            Globals.ThisAddIn.Application.Range("A1").Select()
            Globals.ThisAddIn.Application.Selection.AutoFilter()
        Catch ex As Exception
        End Try
    End Sub
End Class
