' Pulls the vouchers of each listed ledger from a Tally server as XML, lays every ledger entry out
' as a grid row, and writes each ledger's rows to its own new Excel worksheet. One method does all
' of this, in stages for each ledger. The name is escaped for the request, the request is sent
' through GlobalVariable1, and the response text is repaired and parsed. Voucher entries then fill
' DGV_DisplayExt, and the amounts are cleaned before the grid is pasted into the sheet. The grid,
' the Ledger member and the temporary test_Db.XML path pass from one stage to the next, so the
' stages must run in this order.
Imports System
Imports System.Runtime.InteropServices
Imports Newtonsoft.Json.Linq
Imports System.Net.Http
Imports System.IO
Imports Microsoft.Office.Interop
Imports System.Windows.Forms
Imports System.Text.RegularExpressions
Imports System.Text
Imports System.Media
Imports System.ComponentModel
Imports Microsoft.Office.Core
Imports System.Drawing
Imports Excel = Microsoft.Office.Interop.Excel
Imports Word = Microsoft.Office.Interop.Word
Imports Microsoft.Win32
Imports System.Diagnostics
Imports Microsoft.VisualBasic
Imports Newtonsoft.Json
Imports WINCER_Tab
Imports System.Deployment.Application
Imports System.Xml
Imports Mixpanel
Imports System.Data.SqlClient
Imports System.Data.OleDb
Partial Public Class Frm_LedgerScrutiny_3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' For each ledger name in Ary_GSTLiabilities4Ledgers, this requests that ledger's vouchers and
    ''' flattens their entries into DGV_DisplayExt, one row per entry. It then copies the grid to a
    ''' new worksheet named after the ledger. A failed field or list leaves cells empty, while an
    ''' error outside the inner Try blocks ends the run with a message.
    ''' </summary>
    Private Sub GSTLiabilitiesDuringYear_SepWSLogic()
        ' Screen updating and alerts are turned off before any sheet work. In this method only the
        ' connection-error exit turns screen updating back on, and alerts are not turned back on
        ' anywhere in it.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' The data source is dropped before the rows are cleared, because a DataGridView refuses
        ' Rows.Clear while it is data-bound. Later code also sets ColumnCount and adds rows by
        ' hand, which needs an unbound grid.
        DGV_DisplayExt.DataSource = Nothing
        DGV_DisplayExt.Rows.Clear()
        Try
            ' These working values live outside the ledger loop. The voucher loop resets each of
            ' them at its start, so text from one voucher never shows up in the next.
            Dim ResponseXML_Ext As String = Nothing
            ' The progress bar is started once here. EndProgressBar is called at several later
            ' points, including once per ledger right after the request.
            GlobalVariable1.StartProgressBar1()
            ' RequestXML is cleared only once, before the first ledger. Each later ledger
            ' overwrites it only if one of the two source buttons is checked.
            GlobalVariable1.RequestXML = Nothing
            Dim XMLDoc As XmlDocument
            Dim ResponseAmt_TallyValue As String = ""
            Dim ResponseLedgerName_TallyValue As String = ""
            Dim Date_C As String = ""
            Dim Particulars_C As String = ""
            Dim VoucherType_C As String = ""
            Dim VoucherNumber_C As String = ""
            Dim Narration_C As String = ""
            Dim UserName_C As String = ""
            Dim DEBIT_C As String = ""
            Dim CREDIT_C As String = ""
            Dim DNAME_C As String = ""
            Dim CNAME_C As String = ""
            Dim MergedName_C As String = ""
            Dim CheckDouble_C As Double

            For Each LedgerItm As Object In Ary_GSTLiabilities4Ledgers
                ' Each item is turned into text with ToString and stored in the Ledger member
                ' rather than a local. The escaped form is then used by the request, the progress
                ' message and the sheet naming later in the same pass.
                Ledger = LedgerItm.ToString
                ' Each check below runs in turn, so a name gets every substitution in this list
                ' that it matches.
                If Ledger.Contains("&") = True Then
                    Try
                        ' The ampersand must be escaped before the accent substitutions below. If
                        ' it were escaped afterwards, the "&" of each inserted reference would
                        ' also become "&amp;", so "Ĉ" would end up as "&amp;#264;" and the restore
                        ' step would no longer find "&#264;".
                        Ledger = Ledger.Replace("&", "&amp;")
                    Catch ex As Exception

                    End Try
                End If
                ' Double quotes are dropped rather than escaped because the name is later wrapped
                ' in a pair of Chr(34) quotes inside CHILDOF, where an inner quote would end the
                ' quoted name early.
                If Ledger.Contains(Chr(34)) = True Then
                    Try
                        Ledger = Ledger.Replace(Chr(34), "")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Â") = True Then
                    Try
                        ' Accented letters are sent as XML numeric character references of their
                        ' Unicode code points, so "Â" becomes "&#194;". The step after the
                        ' response looks for these same references, so both lists must stay in
                        ' step.
                        Ledger = Ledger.Replace("Â", "&#194;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Ĉ") = True Then
                    Try
                        ' Example: a name "Ĉa" leaves this step as "&#264;a", and the Contains
                        ' test in the restore step after the response then takes the Ĉ branch.
                        Ledger = Ledger.Replace("Ĉ", "&#264;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Ê") = True Then
                    Try
                        Ledger = Ledger.Replace("Ê", "&#202;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Ĝ") = True Then
                    Try
                        Ledger = Ledger.Replace("Ĝ", "&#284;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Ĥ") = True Then
                    Try
                        Ledger = Ledger.Replace("Ĥ", "&#292;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Î") = True Then
                    Try
                        Ledger = Ledger.Replace("Î", "&#206;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Ĵ") = True Then
                    Try
                        Ledger = Ledger.Replace("Ĵ", "&#308;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Ô") = True Then
                    Try
                        Ledger = Ledger.Replace("Ô", "&#212;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Ŝ") = True Then
                    Try
                        Ledger = Ledger.Replace("Ŝ", "&#348;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Û") = True Then
                    Try
                        Ledger = Ledger.Replace("Û", "&#219;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Ŵ") = True Then
                    Try
                        Ledger = Ledger.Replace("Ŵ", "&#372;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Ŷ") = True Then
                    Try
                        Ledger = Ledger.Replace("Ŷ", "&#374;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Ẑ") = True Then
                    Try
                        Ledger = Ledger.Replace("Ẑ", "&#7824;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("â") = True Then
                    Try
                        ' Lowercase letters get their own references. Contains is case-sensitive,
                        ' so "â" is not caught by the "Â" test above and becomes "&#226;" here.
                        Ledger = Ledger.Replace("â", "&#226;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("ĉ") = True Then
                    Try
                        Ledger = Ledger.Replace("ĉ", "&#265;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("ê") = True Then
                    Try
                        Ledger = Ledger.Replace("ê", "&#234;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("ĝ") = True Then
                    Try
                        Ledger = Ledger.Replace("ĝ", "&#285;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("ĥ") = True Then
                    Try
                        Ledger = Ledger.Replace("ĥ", "&#293;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("î") = True Then
                    Try
                        Ledger = Ledger.Replace("î", "&#238;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("ĵ") = True Then
                    Try
                        Ledger = Ledger.Replace("ĵ", "&#309;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("ô") = True Then
                    Try
                        Ledger = Ledger.Replace("ô", "&#244;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("ŝ") = True Then
                    Try
                        Ledger = Ledger.Replace("ŝ", "&#349;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("û") = True Then
                    Try
                        Ledger = Ledger.Replace("û", "&#251;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("ŵ") = True Then
                    Try
                        Ledger = Ledger.Replace("ŵ", "&#373;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("ŷ") = True Then
                    Try
                        Ledger = Ledger.Replace("ŷ", "&#375;")
                    Catch ex As Exception

                    End Try
                End If
                ' The Else on this last check runs whenever the name has no "ẑ" and leaves Ledger
                ' unchanged. It does not mean that no earlier substitution happened.
                If Ledger.Contains("ẑ") = True Then
                    Try
                        Ledger = Ledger.Replace("ẑ", "&#7825;")
                    Catch ex As Exception

                    End Try
                Else
                    Ledger = Ledger
                End If

                ' Everything from building the request to repairing the response sits in this Try.
                ' An exception that escapes it ends the whole method, not just the current ledger,
                ' after a message.
                Try
                    ' If neither button is checked, RequestXML keeps its earlier value: Nothing
                    ' for the first ledger, or the previous ledger's request after that, which is
                    ' then sent again.
                    If Rb_TallyGateway.Checked = True Then

                        ' The request asks for a collection of type VOUCHERS:LEDGER whose parent
                        ' is the quoted ledger name. It fetches date, party name, all ledger
                        ' entries, narration, instrument number, reference and entered-by. This
                        ' variant carries no SVFROMDATE or SVTODATE.
                        GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>Vouchers of Party</ID></HEADER><BODY><DESC><STATICVARIABLES><EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=" & Chr(34) & "Vouchers of Party" & Chr(34) & " ISMODIFY=" & Chr(34) & "No" & Chr(34) & "><TYPE>VOUCHERS:LEDGER</TYPE><CHILDOF>" & Chr(34) & Ledger & Chr(34) & "</CHILDOF><FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"

                    ElseIf Rb_Custom.Checked = True Then

                        ' The custom variant adds from and to dates built as day/month/year from
                        ' the two pickers, with no zero padding, so day 5 of month 3 gives "5/3"
                        ' before the year. The tripled quotes in the VB literal put a literal
                        ' double quote on each side of the date inside each element.
                        GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>Vouchers of Party</ID></HEADER><BODY><DESC><STATICVARIABLES><EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">""" & Dtp_StartDate_Ext.Value.Day & "/" & Dtp_StartDate_Ext.Value.Month & "/" & Dtp_StartDate_Ext.Value.Year & """</SVFROMDATE><SVTODATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">""" & Dtp_EndDate_Ext.Value.Day & "/" & Dtp_EndDate_Ext.Value.Month & "/" & Dtp_EndDate_Ext.Value.Year & """</SVTODATE></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=" & Chr(34) & "Vouchers of Party" & Chr(34) & " ISMODIFY=" & Chr(34) & "No" & Chr(34) & "><TYPE>VOUCHERS:LEDGER</TYPE><CHILDOF>" & Chr(34) & Ledger & Chr(34) & "</CHILDOF><FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                    End If
                    ResponseXML_Ext = Nothing
                    ' The request is left in GlobalVariable1.RequestXML before this call, which
                    ' takes no arguments. Its return value is the raw response text that every
                    ' later step reads and rewrites.
                    ResponseXML_Ext = GlobalVariable1.Response_TallyRequest()

                    Try


                        If Ledger.Contains("&#194;") = True Then
                            Try
                                ' Each Replace has its own Catch. A Nothing response, on which
                                ' Replace throws, therefore passes through the chain unchanged and
                                ' is handled by the empty-response check after this block.
                                ResponseXML_Ext = ResponseXML_Ext.Replace("?", "Â")
                            Catch ex As Exception

                            End Try
                            Try
                                ResponseXML_Ext = ResponseXML_Ext.Replace("�", "Â")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#264;") = True Then
                            Try
                                ResponseXML_Ext = ResponseXML_Ext.Replace("?", "Ĉ")
                            Catch ex As Exception

                            End Try
                            Try
                                ResponseXML_Ext = ResponseXML_Ext.Replace("�", "Ĉ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#202;") = True Then
                            Try
                                ResponseXML_Ext = ResponseXML_Ext.Replace("?", "Ê")
                            Catch ex As Exception

                            End Try
                            Try
                                ResponseXML_Ext = ResponseXML_Ext.Replace("�", "Ê")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#284;") = True Then
                            Try
                                ResponseXML_Ext = ResponseXML_Ext.Replace("?", "Ĝ")
                            Catch ex As Exception

                            End Try
                            Try
                                ResponseXML_Ext = ResponseXML_Ext.Replace("�", "Ĝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#292;") = True Then
                            Try
                                ResponseXML_Ext = ResponseXML_Ext.Replace("?", "Ĥ")
                            Catch ex As Exception

                            End Try
                            Try
                                ResponseXML_Ext = ResponseXML_Ext.Replace("�", "Ĥ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#206;") = True Then
                            Try
                                ResponseXML_Ext = ResponseXML_Ext.Replace("?", "Î")
                            Catch ex As Exception

                            End Try
                            Try
                                ResponseXML_Ext = ResponseXML_Ext.Replace("�", "Î")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#308;") = True Then
                            Try
                                ResponseXML_Ext = ResponseXML_Ext.Replace("?", "Ĵ")
                            Catch ex As Exception

                            End Try
                            Try
                                ResponseXML_Ext = ResponseXML_Ext.Replace("�", "Ĵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#212;") = True Then
                            Try
                                ResponseXML_Ext = ResponseXML_Ext.Replace("?", "Ô")
                            Catch ex As Exception

                            End Try
                            Try
                                ResponseXML_Ext = ResponseXML_Ext.Replace("�", "Ô")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#348;") = True Then
                            Try
                                ResponseXML_Ext = ResponseXML_Ext.Replace("?", "Ŝ")
                            Catch ex As Exception

                            End Try
                            Try
                                ResponseXML_Ext = ResponseXML_Ext.Replace("�", "Ŝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#219;") = True Then
                            Try
                                ResponseXML_Ext = ResponseXML_Ext.Replace("?", "Û")
                            Catch ex As Exception

                            End Try
                            Try
                                ResponseXML_Ext = ResponseXML_Ext.Replace("�", "Û")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#372;") = True Then
                            Try
                                ResponseXML_Ext = ResponseXML_Ext.Replace("?", "Ŵ")
                            Catch ex As Exception

                            End Try
                            Try
                                ResponseXML_Ext = ResponseXML_Ext.Replace("�", "Ŵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#374;") = True Then
                            Try
                                ResponseXML_Ext = ResponseXML_Ext.Replace("?", "Ŷ")
                            Catch ex As Exception

                            End Try
                            Try
                                ResponseXML_Ext = ResponseXML_Ext.Replace("�", "Ŷ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#7824;") = True Then
                            Try
                                ResponseXML_Ext = ResponseXML_Ext.Replace("?", "Ẑ")
                            Catch ex As Exception

                            End Try
                            Try
                                ResponseXML_Ext = ResponseXML_Ext.Replace("�", "Ẑ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#226;") = True Then
                            Try
                                ResponseXML_Ext = ResponseXML_Ext.Replace("?", "â")
                            Catch ex As Exception

                            End Try
                            Try
                                ResponseXML_Ext = ResponseXML_Ext.Replace("�", "â")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#265;") = True Then
                            Try
                                ResponseXML_Ext = ResponseXML_Ext.Replace("?", "ĉ")
                            Catch ex As Exception

                            End Try
                            Try
                                ResponseXML_Ext = ResponseXML_Ext.Replace("�", "ĉ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#234;") = True Then
                            Try
                                ResponseXML_Ext = ResponseXML_Ext.Replace("?", "ê")
                            Catch ex As Exception

                            End Try
                            Try
                                ResponseXML_Ext = ResponseXML_Ext.Replace("�", "ê")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#285;") = True Then
                            Try
                                ResponseXML_Ext = ResponseXML_Ext.Replace("?", "ĝ")
                            Catch ex As Exception

                            End Try
                            Try
                                ResponseXML_Ext = ResponseXML_Ext.Replace("�", "ĝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#293;") = True Then
                            Try
                                ResponseXML_Ext = ResponseXML_Ext.Replace("?", "ĥ")
                            Catch ex As Exception

                            End Try
                            Try
                                ResponseXML_Ext = ResponseXML_Ext.Replace("�", "ĥ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#238;") = True Then
                            Try
                                ResponseXML_Ext = ResponseXML_Ext.Replace("?", "î")
                            Catch ex As Exception

                            End Try
                            Try
                                ResponseXML_Ext = ResponseXML_Ext.Replace("�", "î")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#309;") = True Then
                            Try
                                ResponseXML_Ext = ResponseXML_Ext.Replace("?", "ĵ")
                            Catch ex As Exception

                            End Try
                            Try
                                ResponseXML_Ext = ResponseXML_Ext.Replace("�", "ĵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#244;") = True Then
                            Try
                                ResponseXML_Ext = ResponseXML_Ext.Replace("?", "ô")
                            Catch ex As Exception

                            End Try
                            Try
                                ResponseXML_Ext = ResponseXML_Ext.Replace("�", "ô")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#349;") = True Then
                            Try
                                ResponseXML_Ext = ResponseXML_Ext.Replace("?", "ŝ")
                            Catch ex As Exception

                            End Try
                            Try
                                ResponseXML_Ext = ResponseXML_Ext.Replace("�", "ŝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#251;") = True Then
                            Try
                                ResponseXML_Ext = ResponseXML_Ext.Replace("?", "û")
                            Catch ex As Exception

                            End Try
                            Try
                                ResponseXML_Ext = ResponseXML_Ext.Replace("�", "û")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#373;") = True Then
                            Try
                                ResponseXML_Ext = ResponseXML_Ext.Replace("?", "ŵ")
                            Catch ex As Exception

                            End Try
                            Try
                                ResponseXML_Ext = ResponseXML_Ext.Replace("�", "ŵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#375;") = True Then
                            Try
                                ResponseXML_Ext = ResponseXML_Ext.Replace("?", "ŷ")
                            Catch ex As Exception

                            End Try
                            Try
                                ResponseXML_Ext = ResponseXML_Ext.Replace("�", "ŷ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#7825;") = True Then
                            Try
                                ResponseXML_Ext = ResponseXML_Ext.Replace("?", "ẑ")
                            Catch ex As Exception

                            End Try
                            Try
                                ResponseXML_Ext = ResponseXML_Ext.Replace("�", "ẑ")
                            Catch ex As Exception

                            End Try
                        Else
                            ResponseXML_Ext = ResponseXML_Ext.Replace("?", "")
                        End If
                    Catch ex As Exception

                    End Try

                    Try
                        ' HttpReplace is called here inside the connection Try and again just
                        ' after it. It takes no arguments, and each call ignores any error.
                        GlobalVariable1.HttpReplace()
                    Catch ex As Exception

                    End Try
                Catch ex As Exception
                    ' On a request failure the method stops for all remaining ledgers. Sheets
                    ' already made for earlier ledgers stay in the workbook, and only screen
                    ' updating is turned back on before leaving.
                    GlobalVariable1.EndProgressBar()
                    MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception
                End Try
                GlobalVariable1.EndProgressBar()
                ' The message shows the escaped name, so "A & B" appears as "A &amp; B" and
                ' accented letters appear as their numeric references.
                WINCER_PF.processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")
                ' In Visual Basic an empty string equals Nothing. A missing response and an empty
                ' one therefore both skip this ledger, and the next ledger is requested.
                If ResponseXML_Ext = Nothing Then
                    ' The progress bar is ended again before skipping, and no grid clearing,
                    ' parsing or sheet creation happens for this ledger.
                    GlobalVariable1.EndProgressBar()
                    Continue For
                End If
                ' XML Format Response XMl Starts here 

                Try

                    ' The cleanup runs in its own Try, so if it fails, the response as it came out
                    ' of the restore step is what gets parsed.
                    Dim input As String = ResponseXML_Ext
                    ' Encoded line breaks and "&quot;" are removed from the raw text before
                    ' parsing, so values come out on one line without quote marks. "&#13;&#10;"
                    ' comes first in the pattern so that a CR LF pair is removed as one match.
                    Dim regex As New System.Text.RegularExpressions.Regex("&#13;&#10;|&#10;|&#13;|&quot;", System.Text.RegularExpressions.RegexOptions.Compiled)
                    Dim replacement As String = ""

                    Dim output As String = regex.Replace(input, replacement)

                    ' From here on ResponseXML_Ext holds the cleaned text, and that text is the
                    ' only copy that is parsed.
                    ResponseXML_Ext = output

                Catch ex As Exception

                End Try

                Try
                    ' Chr(5) is a control character that XML 1.0 does not allow, and
                    ' XmlDocument.Load rejects text containing it, so each one becomes a space
                    ' before parsing. The same replacement repeats below, after the grid is
                    ' cleared, and then finds nothing left to change.
                    ResponseXML_Ext = ResponseXML_Ext.Replace(Chr(5), Space(1))
                Catch ex As Exception

                End Try
                ' The grid is emptied once per ledger, after the empty-response check, so each
                ' worksheet holds only the current ledger's rows.
                DGV_DisplayExt.Rows.Clear()

                Try
                    ResponseXML_Ext = ResponseXML_Ext.Replace(Chr(5), Space(1))
                Catch ex As Exception

                End Try

                Try
                    ' A new XmlDocument is made for each ledger, so queries never see nodes from
                    ' an earlier response.
                    XMLDoc = New XmlDocument()
                    Try
                        ' The text is parsed straight from memory first. Only if that throws is it
                        ' handed to GetNewXMLFile, and the document is then read from test_Db.XML
                        ' under pfFolderPath. If that second load also throws, the Catch at the
                        ' end of this block skips every voucher of the ledger, so no rows are
                        ' added for it.
                        XMLDoc.Load(New StringReader(ResponseXML_Ext))
                    Catch ex As Exception
                        GetNewXMLFile(ResponseXML_Ext)

                        XMLDoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                    End Try


                    ' The absolute path matches only VOUCHER elements directly under
                    ' ENVELOPE/BODY/DATA/COLLECTION. A response shaped any other way gives an
                    ' empty list and no rows.
                    Dim XMLnode_DisplayExt As XmlNodeList = XMLDoc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")
                    For Each itm As XmlNode In XMLnode_DisplayExt

                        ' Every working value is reset at the start of each voucher, so a field
                        ' missing from this voucher shows as empty rather than carrying over from
                        ' the previous one.
                        ResponseLedgerName_TallyValue = ""
                        ResponseAmt_TallyValue = ""
                        Date_C = ""
                        Particulars_C = ""
                        VoucherType_C = ""
                        VoucherNumber_C = ""
                        Narration_C = ""
                        UserName_C = ""
                        DEBIT_C = ""
                        CREDIT_C = ""
                        DNAME_C = ""
                        CNAME_C = ""
                        MergedName_C = ""
                        CheckDouble_C = Nothing
                        Try
                            ' The three reads share one Try. A missing DATE throws before the type
                            ' and number are read, and all three stay empty. A missing
                            ' VOUCHERNUMBER leaves the date and type already set.
                            Date_C = itm.SelectSingleNode("DATE").InnerText
                            VoucherType_C = itm.SelectSingleNode("VOUCHERTYPENAME").InnerText
                            VoucherNumber_C = itm.SelectSingleNode("VOUCHERNUMBER").InnerText

                        Catch ex As Exception

                        End Try
                        Dim MergedDate_C As String = Nothing
                        Try
                            ' An empty date leaves MergedDate_C as Nothing, so the first cell of
                            ' every row for this voucher stays empty.
                            If Date_C Is Nothing Or Date_C = "" Then
                            Else
                                ' The date is read as yyyyMMdd: characters 0–3 are the year, 4–5
                                ' the month and 6–7 the day. CDate on the rebuilt day/month/year
                                ' text only tests that it parses, and its result is overwritten at
                                ' once. The displayed form is the day, the text getMonthName
                                ' returns for the two-digit month, and the year, separated by
                                ' spaces.
                                MergedDate_C = CDate(Date_C.Substring(6, 2) & "/" & Date_C.Substring(4, 2) & "/" & Date_C.Substring(0, 4))
                                MergedDate_C = Date_C.Substring(6, 2) & " " & getMonthName(Date_C.Substring(4, 2)) & " " & Date_C.Substring(0, 4)
                            End If
                        Catch ex As Exception
                            ' When CDate fails, the same display text is built anyway. If DATE is
                            ' shorter than eight characters, Substring throws here, outside this
                            ' Try. The Catch around the voucher loop then ends the loop, and the
                            ' rest of this ledger's vouchers are skipped.
                            MergedDate_C = Date_C.Substring(6, 2) & " " & getMonthName(Date_C.Substring(4, 2)) & " " & Date_C.Substring(0, 4)


                        End Try
                        Try
                            DGV_DisplayExt.Refresh()
                            ' ColumnCount is forced to six before each new row. The columns are 0
                            ' date, 1 ledger name, 2 voucher type, 3 voucher number, 4 amounts
                            ' containing a minus sign and 5 other amounts. Grid columns 4 and 5
                            ' later land in sheet columns E and F.
                            DGV_DisplayExt.ColumnCount = 6
                        Catch ex As Exception

                        End Try

                        ' The voucher's first row is added before its entries are read. A voucher
                        ' with no entries in any of the three lists therefore still gives one row
                        ' holding only date, type and number.
                        DGV_DisplayExt.Rows.Add()
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = MergedDate_C
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VoucherType_C
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VoucherNumber_C


                        Dim XMLnodelist_DispExt As XmlNodeList = itm.SelectNodes("LEDGERENTRIES.LIST")
                        ' Cnt is declared once per voucher and keeps counting through
                        ' LEDGERENTRIES.LIST, ALLLEDGERENTRIES.LIST and the inventory allocations.
                        ' Only the voucher's very first entry fills the row added above, and each
                        ' later entry adds a row that repeats date, type and number. Example: one
                        ' LEDGERENTRIES node and two ALLLEDGERENTRIES nodes give three rows.
                        Dim Cnt As Integer = 0
                        For Each Item As XmlNode In XMLnodelist_DispExt

                            If Cnt = 0 Then

                                ResponseLedgerName_TallyValue = ""
                                ResponseAmt_TallyValue = ""
                                Try
                                    ' Both reads share one Try. A missing LEDGERNAME also leaves
                                    ' the amount empty, and an empty amount lands as empty text in
                                    ' column 5.
                                    ResponseLedgerName_TallyValue = Item.SelectSingleNode("LEDGERNAME").InnerText
                                    ResponseAmt_TallyValue = Item.SelectSingleNode("AMOUNT").InnerText

                                Catch ex As Exception

                                End Try
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = ResponseLedgerName_TallyValue
                                ' The sign decides the column. An amount containing "-" goes to
                                ' column 4 with the minus removed, and any other amount goes to
                                ' column 5. Example: "-1250.00" gives "1250.00" in column 4, and
                                ' "300.00" gives "300.00" in column 5.
                                If ResponseAmt_TallyValue.Contains("-") = True Then
                                    If ResponseAmt_TallyValue.Contains("=") = True Then
                                        ' With an "=", only the piece after the first "=" is kept
                                        ' and any later pieces are dropped. Example: "X = -₹ 500"
                                        ' gives Amt_space(1) as " -₹ 500", and removing "-₹ "
                                        ' leaves " 500". The leading space is stripped by the
                                        ' cleanup after the voucher loop.
                                        Dim Amt_space() As String = ResponseAmt_TallyValue.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amt_space(1).Replace("-₹ ", "")
                                    Else

                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = ResponseAmt_TallyValue.Replace("-", "")
                                    End If
                                Else
                                    If ResponseAmt_TallyValue.Contains("=") = True Then
                                        Dim Amt_space() As String = ResponseAmt_TallyValue.Split("=")
                                        ' For a positive amount the removed text is " ₹ ", with a
                                        ' space on each side. Example: "Y = ₹ 300" gives " ₹ 300"
                                        ' after the split and "300" after the Replace.
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amt_space(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = ResponseAmt_TallyValue

                                    End If
                                End If
                            Else
                                ' This branch handles every entry after the voucher's first. It
                                ' adds a fresh row and fills it the same way as the first-entry
                                ' branch, using its own locals so the first entry's values stay
                                ' untouched.
                                Try
                                    DGV_DisplayExt.Refresh()
                                    DGV_DisplayExt.ColumnCount = 6
                                Catch ex As Exception

                                End Try

                                DGV_DisplayExt.Rows.Add()
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = MergedDate_C
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VoucherType_C
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VoucherNumber_C

                                Dim ResponseLedgerName_TallyValue4 As String = ""
                                Dim ResponseAmt_TallyValue4 As String = ""
                                Try
                                    ResponseLedgerName_TallyValue4 = Item.SelectSingleNode("LEDGERNAME").InnerText
                                    ResponseAmt_TallyValue4 = Item.SelectSingleNode("AMOUNT").InnerText

                                Catch ex As Exception

                                End Try
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = ResponseLedgerName_TallyValue4
                                If ResponseAmt_TallyValue4.Contains("-") = True Then
                                    If ResponseAmt_TallyValue4.Contains("=") = True Then
                                        Dim Amt_space() As String = ResponseAmt_TallyValue4.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amt_space(1).Replace("-₹ ", "")
                                    Else

                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = ResponseAmt_TallyValue4.Replace("-", "")
                                    End If
                                Else
                                    If ResponseAmt_TallyValue4.Contains("=") = True Then
                                        Dim Amt_space() As String = ResponseAmt_TallyValue4.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amt_space(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = ResponseAmt_TallyValue4

                                    End If
                                End If

                            End If

                            ' Cnt grows for every node, including nodes whose fields failed to
                            ' read, so a blank entry still takes its own row.
                            Cnt = Cnt + 1
                        Next

                        ' Nested Voucher Loop
                        Try
                            ' This list is read inside its own Try. An error on one of its entries
                            ' stops the rest of this list, but the inventory allocations below are
                            ' still read.
                            Dim XMLnodelist_DispExt2 As XmlNodeList = itm.SelectNodes("ALLLEDGERENTRIES.LIST")
                            For Each Item2 As XmlNode In XMLnodelist_DispExt2

                                ' Cnt is zero here only when the voucher had no LEDGERENTRIES.LIST
                                ' nodes. The first of these entries then fills the row added for
                                ' the voucher.
                                If Cnt = 0 Then
                                    Dim ResponseLedgerName_TallyValue2 As String = ""
                                    Dim ResponseAmt_TallyValue2 As String = ""
                                    Try
                                        ResponseLedgerName_TallyValue2 = Item2.SelectSingleNode("LEDGERNAME").InnerText
                                        ResponseAmt_TallyValue2 = Item2.SelectSingleNode("AMOUNT").InnerText

                                    Catch ex As Exception

                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = ResponseLedgerName_TallyValue2
                                    If ResponseAmt_TallyValue2.Contains("-") = True Then
                                        If ResponseAmt_TallyValue2.Contains("=") = True Then
                                            Dim Amt_space() As String = ResponseAmt_TallyValue2.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amt_space(1).Replace("-₹ ", "")
                                        Else

                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = ResponseAmt_TallyValue2.Replace("-", "")
                                        End If
                                    Else
                                        If ResponseAmt_TallyValue2.Contains("=") = True Then
                                            Dim Amt_space() As String = ResponseAmt_TallyValue2.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amt_space(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = ResponseAmt_TallyValue2

                                        End If
                                    End If
                                Else
                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 6
                                    Catch ex As Exception

                                    End Try

                                    DGV_DisplayExt.Rows.Add()
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = MergedDate_C
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VoucherType_C
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VoucherNumber_C

                                    Dim ResponseLedgerName_TallyValue4 As String = ""
                                    Dim ResponseAmt_TallyValue4 As String = ""
                                    Try
                                        ResponseLedgerName_TallyValue4 = Item2.SelectSingleNode("LEDGERNAME").InnerText
                                        ResponseAmt_TallyValue4 = Item2.SelectSingleNode("AMOUNT").InnerText

                                    Catch ex As Exception

                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = ResponseLedgerName_TallyValue4
                                    If ResponseAmt_TallyValue4.Contains("-") = True Then
                                        If ResponseAmt_TallyValue4.Contains("=") = True Then
                                            Dim Amt_space() As String = ResponseAmt_TallyValue4.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amt_space(1).Replace("-₹ ", "")
                                        Else

                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = ResponseAmt_TallyValue4.Replace("-", "")
                                        End If
                                    Else
                                        If ResponseAmt_TallyValue4.Contains("=") = True Then
                                            Dim Amt_space() As String = ResponseAmt_TallyValue4.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amt_space(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = ResponseAmt_TallyValue4

                                        End If
                                    End If

                                End If

                                Cnt = Cnt + 1
                            Next
                        Catch ex As Exception

                        End Try


                        ' Nested Inventory Entries Loop2
                        Try
                            ' The path collects the accounting allocations under every inventory
                            ' entry of the voucher, in document order. They continue the same Cnt
                            ' count, so each becomes its own row unless it is the voucher's first
                            ' entry overall.
                            Dim XMLnodelist_DispExt2 As XmlNodeList = itm.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                            For Each Item2 As XmlNode In XMLnodelist_DispExt2

                                ' Cnt is zero here only when neither earlier list produced a node
                                ' for this voucher.
                                If Cnt = 0 Then
                                    Dim ResponseLedgerName_TallyValue2 As String = ""
                                    Dim ResponseAmt_TallyValue2 As String = ""
                                    Try
                                        ResponseLedgerName_TallyValue2 = Item2.SelectSingleNode("LEDGERNAME").InnerText
                                        ResponseAmt_TallyValue2 = Item2.SelectSingleNode("AMOUNT").InnerText

                                    Catch ex As Exception

                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = ResponseLedgerName_TallyValue2
                                    If ResponseAmt_TallyValue2.Contains("-") = True Then
                                        If ResponseAmt_TallyValue2.Contains("=") = True Then
                                            Dim Amt_space() As String = ResponseAmt_TallyValue2.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amt_space(1).Replace("-₹ ", "")
                                        Else

                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = ResponseAmt_TallyValue2.Replace("-", "")
                                        End If
                                    Else
                                        If ResponseAmt_TallyValue2.Contains("=") = True Then
                                            Dim Amt_space() As String = ResponseAmt_TallyValue2.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amt_space(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = ResponseAmt_TallyValue2

                                        End If
                                    End If
                                Else
                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 6
                                    Catch ex As Exception

                                    End Try

                                    DGV_DisplayExt.Rows.Add()
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = MergedDate_C
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VoucherType_C
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VoucherNumber_C

                                    Dim ResponseLedgerName_TallyValue4 As String = ""
                                    Dim ResponseAmt_TallyValue4 As String = ""
                                    Try
                                        ResponseLedgerName_TallyValue4 = Item2.SelectSingleNode("LEDGERNAME").InnerText
                                        ResponseAmt_TallyValue4 = Item2.SelectSingleNode("AMOUNT").InnerText

                                    Catch ex As Exception

                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = ResponseLedgerName_TallyValue4
                                    If ResponseAmt_TallyValue4.Contains("-") = True Then
                                        If ResponseAmt_TallyValue4.Contains("=") = True Then
                                            Dim Amt_space() As String = ResponseAmt_TallyValue4.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amt_space(1).Replace("-₹ ", "")
                                        Else

                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = ResponseAmt_TallyValue4.Replace("-", "")
                                        End If
                                    Else
                                        If ResponseAmt_TallyValue4.Contains("=") = True Then
                                            Dim Amt_space() As String = ResponseAmt_TallyValue4.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amt_space(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = ResponseAmt_TallyValue4

                                        End If
                                    End If

                                End If

                                Cnt = Cnt + 1
                            Next
                        Catch ex As Exception

                        End Try

                    Next
                Catch ex As Exception

                End Try

                Try
                    ' The cleanup runs over every grid row after all of the ledger's vouchers are
                    ' placed. It rewrites columns 4 and 5 as text made only of digits and dots.
                    For i As Integer = 0 To DGV_DisplayExt.Rows.Count - 1
                        ' Cells that were never set are Nothing and are left alone. A row filled
                        ' from a positive amount has Nothing in column 4, and a row from a
                        ' negative amount has Nothing in column 5.
                        If DGV_DisplayExt.Rows(i).Cells(4).Value Is Nothing Then
                        Else
                            ' The minus is stripped first, and then every character that is not a
                            ' digit or a dot is removed. Example: " -₹ 1,250.00" becomes
                            ' "1250.00". The grouping comma goes too, so the amount is pasted as
                            ' one plain figure.
                            DGV_DisplayExt.Rows(i).Cells(4).Value = DGV_DisplayExt.Rows(i).Cells(4).Value.ToString.Replace("-", "")
                            Dim cellValue As String = DGV_DisplayExt.Rows(i).Cells(4).Value
                            ' An empty string compares equal to Nothing in Visual Basic, so empty
                            ' cells skip the filter and are written back as empty.
                            If (cellValue <> Nothing) Then
                                ' For Each reads the string as it was when the loop started, so
                                ' reassigning cellValue inside does not change which characters
                                ' are visited. Each Replace removes every copy of that character
                                ' at once, and later visits to the same character find nothing
                                ' left to remove.
                                For Each chr As Char In cellValue
                                    Select Case chr
                                        Case "0"c To "9"c, "."c
                                        Case Else
                                            cellValue = cellValue.Replace(chr, String.Empty)
                                    End Select
                                Next
                            End If
                            DGV_DisplayExt.Rows(i).Cells(4).Value = cellValue
                        End If

                        If DGV_DisplayExt.Rows(i).Cells(5).Value Is Nothing Then
                        Else
                            ' Column 5 goes through the same filter without the separate minus
                            ' step. The filter removes any "-" there anyway.
                            Dim cellValue2 As String = DGV_DisplayExt.Rows(i).Cells(5).Value
                            If (cellValue2 <> Nothing) Then
                                For Each chr As Char In cellValue2
                                    Select Case chr
                                        Case "0"c To "9"c, "."c
                                        Case Else
                                            cellValue2 = cellValue2.Replace(chr, String.Empty)
                                    End Select
                                Next
                            End If
                            DGV_DisplayExt.Rows(i).Cells(5).Value = cellValue2
                        End If
                    Next
                Catch ex As Exception

                End Try

                ' This right alignment affects only the grid on the form. The sheet's alignment is
                ' set separately after the paste.
                DGV_DisplayExt.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                DGV_DisplayExt.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

                ' The active workbook's name is read for each ledger, and that workbook is
                ' reactivated before the sheet is added. All new sheets therefore go into
                ' whichever workbook is active at this point.
                Dim ActiveWB_TAAT_DB4 As String = Globals.ThisAddIn.Application.ActiveWorkbook.Name
                ' A ledger whose vouchers produced no rows gets no worksheet. The progress bar is
                ' ended and the loop moves to the next name.
                If (DGV_DisplayExt.RowCount = 0) Then
                    GlobalVariable1.EndProgressBar()
                Else
                    Globals.ThisAddIn.Application.Workbooks(ActiveWB_TAAT_DB4).Activate()
                    Globals.ThisAddIn.Application.ActiveWorkbook.Activate()
                    Dim oSheet_TAAT_DB_DisplayExt As Object
                    ' The first argument is left out and the second places the new sheet after the
                    ' sheet active now. Excel makes the added sheet active, and every ActiveSheet
                    ' call below relies on that.
                    oSheet_TAAT_DB_DisplayExt = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                    ' Excel sheet names hold at most 31 characters, and "GST_" plus 27 characters
                    ' fits exactly. Substring throws for names shorter than 27, and the Catch
                    ' keeps the whole name. "&amp;" is turned back into "&" before
                    ' REMOVEALPHANUMERIC. The other references added above are not undone here.
                    Try
                        LedgerName1 = Ledger.Replace("&amp;", "&")
                        LedgerName1 = REMOVEALPHANUMERIC(LedgerName1)
                        LedgerName1 = LedgerName1.Replace(" ", "_")
                        Try
                            LedgerName1 = LedgerName1.Substring(0, 27)
                        Catch ex As Exception
                            LedgerName1 = LedgerName1
                        End Try

                        Globals.ThisAddIn.Application.ActiveSheet.Name = "GST_" & LedgerName1
                    Catch ex As Exception
                        ' The first rename fails, for example, when a sheet with that name already
                        ' exists, since Excel rejects duplicate sheet names. The fallback keeps at
                        ' most 20 characters and adds "_" and the current millisecond, 0 to 999.
                        ' "GST_" plus 20 plus 1 plus at most 3 digits is at most 28 characters. If
                        ' this rename also fails, the outer Catch ends the run with a message.
                        LedgerName2 = Ledger.Replace("&amp;", "&")
                        LedgerName2 = REMOVEALPHANUMERIC(LedgerName2)
                        LedgerName2 = LedgerName2.Replace(" ", "_")
                        Try
                            LedgerName2 = LedgerName2.Substring(0, 20)
                        Catch
                            LedgerName2 = LedgerName2
                        End Try

                        LedgerName2 = LedgerName2 & "_" & Now.Millisecond
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "GST_" & LedgerName2
                    End Try

                    Try
                        ' Delimiters runs after the sheet is named and before any data is written,
                        ' with any error ignored.
                        GlobalVariable1.Delimiters()
                    Catch ex As Exception

                    End Try
                    For i As Integer = 0 To DGV_DisplayExt.Columns.Count - 1
                        ' Row 1 receives the grid's column header texts, one per column, so the
                        ' sheet gets as many headed columns as the grid has.
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).value = DGV_DisplayExt.Columns(i).HeaderText.ToString
                    Next
                    Dim WSO_Tempr_DisplayExt As Object = Globals.ThisAddIn.Application.ActiveSheet
                    Dim JV_DisplayExt As Object = WSO_Tempr_DisplayExt.Range("A1")
                    JV_DisplayExt.EntireRow.Font.Bold = True
                    ' The grid is copied without headers because row 1 already has them. SelectAll
                    ' and GetClipboardContent yield the rows as tab-separated Unicode text. That
                    ' text replaces whatever was on the clipboard and is pasted from A2 down.
                    DGV_DisplayExt.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    DGV_DisplayExt.SelectAll()
                    ' GetClipboardContent gives Nothing when nothing is selected. The grid has
                    ' rows on this branch, and any failure here falls to the outer Catch and ends
                    ' the run.
                    Dim dataObj_Ext As DataObject = DGV_DisplayExt.GetClipboardContent()
                    Dim s_DEX As String = TryCast(dataObj_Ext.GetData(DataFormats.UnicodeText), String)
                    Clipboard.SetText(s_DEX, TextDataFormat.UnicodeText)

                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                    ' The paste follows the grid's row order: vouchers in response order, each
                    ' first row followed by that voucher's extra entry rows.
                    Globals.ThisAddIn.Application.ActiveSheet.Paste()

                    WSO_Tempr_DisplayExt = Nothing
                    ' JV_DisplayExt, a COM range, is passed to releaseObject1, while the sheet
                    ' variable is only set to Nothing.
                    releaseObject1(JV_DisplayExt)

                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                    ' Columns are autofitted once before the header styling and again after it, so
                    ' widths reflect the final bold header text.
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = (Excel.XlVAlign.xlVAlignTop)
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = (Excel.XlHAlign.xlHAlignLeft)
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = (Excel.XlHAlign.xlHAlignLeft)

                    Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                    ' Selecting row 2 before setting FreezePanes freezes everything above it, so
                    ' the header row stays in view while scrolling.
                    Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = (Excel.XlVAlign.xlVAlignCenter)
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = (Excel.XlHAlign.xlHAlignCenter)
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                    ' Every used column wider than 80 is narrowed to 80 and gets wrapping. The
                    ' loop counter is declared as Object, so the arithmetic on it is late-bound.
                    For c As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, c + 1).entirecolumn.select
                        If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                            Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, c + 1).entirecolumn.WrapText = True
                        End If
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, c + 1).select
                    Next

                    Try
                        ' Column A, through A2's entire column, and the columns picked by Cells(1,
                        ' 4), Cells(1, 5) and Cells(1, 6), that is D, E and F, are right-aligned.
                        ' Application.Cells refers to the active sheet, which is the sheet just
                        ' added.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = (Excel.XlHAlign.xlHAlignRight)
                        Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = (Excel.XlHAlign.xlHAlignRight)
                        Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = (Excel.XlHAlign.xlHAlignRight)
                        Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = (Excel.XlHAlign.xlHAlignRight)
                        Globals.ThisAddIn.Application.Cells(1, 1).select
                    Catch ex As Exception

                    End Try

                    Try
                        ' E and F hold grid columns 4 and 5, the two amount columns, so only these
                        ' get the Comma style.
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select()
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    Catch ex As Exception

                    End Try

                    ' Right-aligning whole columns above also changed the header cells in those
                    ' columns. The header row is centred and made bold again here.
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = (Excel.XlVAlign.xlVAlignCenter)
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = (Excel.XlHAlign.xlHAlignCenter)
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                    Try
                        ' HormoniseColName is called with no arguments, and any error is ignored.
                        Call GlobalVariable1.HormoniseColName()
                    Catch ex As Exception

                    End Try
                    GlobalVariable1.EndProgressBar()
                    Try
                        ' The temporary XML from the fallback load is deleted only on this branch.
                        ' A ledger with no rows leaves any such file in place until a later ledger
                        ' reaches here.
                        If File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                            File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                        End If
                    Catch ex As Exception

                    End Try
                    Try


                        ' Delete_EmptyColumns runs inside a Try, but FreezeHeaderRow does not, so
                        ' a failure there goes to the outer Catch and ends the run. Both calls
                        ' appear twice, in this order.
                        Call Delete_EmptyColumns()

                    Catch ex As Exception
                    End Try
                    Call GlobalVariable1.FreezeHeaderRow()
                    Try

                        Call Delete_EmptyColumns()

                    Catch ex As Exception

                    End Try
                    Call GlobalVariable1.FreezeHeaderRow()
                    ' The final autofit runs after empty columns may have been removed, so widths
                    ' match the columns that remain.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    ' With A1 selected, AutoFilter puts filter buttons on the header row of the
                    ' region around A1. A freshly added sheet has no filter yet, so the call turns
                    ' filtering on rather than off.
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                End If
            Next
        Catch ex As Exception
            ' Errors that reach this Catch end the loop for all remaining ledgers. Unlike the
            ' connection-error exit, this path does not turn screen updating back on.
            GlobalVariable1.EndProgressBar()
            MessageBox.Show("Error: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub


End Class
