' Builds a worksheet of TDS ledger transactions from Tally. It loops over the names in
' Ary_TDSLiabilityDuringYearLedgers, which TDSLiabilityDuringYear4Ledgers clears and refills. For
' each name it escapes the text, sends an XML collection request through
' GlobalVariable1.Response_TallyRequest for the vouchers between the two date pickers, patches and
' parses the reply, and adds one DGV_DisplayExt row per ledger entry. After the loop, the amount
' columns are reduced to digits and points, and the grid is pasted through the clipboard onto a
' new formatted sheet. An empty grid gives a "No Records Found" sheet instead, and every
' formatting step targets whichever sheet is active.
#Region "Imports"
Imports System
Imports System.Collections.Generic
Imports System.Data
Imports System.Drawing
Imports System.Text
Imports System.Windows.Forms
Imports Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop
Imports System.Net.Mime.MediaTypeNames
Imports VB = Microsoft.VisualBasic
Imports System.Management
Imports System.Xml
Imports WINCER_PF.processThread
Imports Microsoft.Office.Tools.Excel
Imports Microsoft.Office.Tools.Excel.Extensions
Imports System.IO
Imports Newtonsoft.Json.Linq
Imports Microsoft.Win32.TaskScheduler
Imports System.Net.WebRequestMethods
Imports WINCER_PF
#End Region
Partial Public Class Frm_LedgerScrutiny_3
    Inherits System.Windows.Forms.Form


#Region "TDS Liability During Year"
    ''' <summary>
    ''' Fetches the vouchers of each ledger in Ary_TDSLiabilityDuringYearLedgers for the chosen
    ''' period. It fills DGV_DisplayExt with one row per ledger entry, then copies the grid to a new
    ''' formatted sheet.
    ''' </summary>
    Private Sub TDSLiabilityDuringYearLedgers()

        ' Screen updating and alerts are turned back on in the outer Catch. The connection-failure
        ' exit turns screen updating back on.
        Globals.ThisAddIn.Application.ScreenUpdating = False

        Globals.ThisAddIn.Application.DisplayAlerts = False

        ' DataSource is cleared first because Rows.Clear cannot be used while the grid is bound.
        ' The grid is cleared once, so rows from every ledger build up in the same grid.
        Me.DGV_DisplayExt.DataSource = Nothing
        Me.DGV_DisplayExt.Rows.Clear()

        ' One Try covers the whole request, parse and export run. Two exits skip its Catch: the
        ' connection-failure Exit Sub inside the loop and the no-rows Exit Sub. Both also skip
        ' EmpRow and the AutoFilter call at the end.
        Try
            ' The progress bar is started once for the whole run. EndProgressBar is then called
            ' after every ledger's request and followed by processThread.Show, so from the first
            ' ledger on the user sees per-ledger messages instead of this bar.
            GlobalVariable1.StartProgressBar1()
            ' result_Data is reused for every ledger. It is reset to Nothing just before each
            ' request, so a failed or empty reply never carries over text from the previous
            ' ledger.
            Dim result_Data As String = Nothing
            ' RequestXML is cleared once before the loop and overwritten with a new envelope for
            ' every ledger. After the run it holds the envelope of the last ledger requested.
            GlobalVariable1.RequestXML = Nothing
            ' Ary_TDSLiabilityDuringYearLedgers is filled by TDSLiabilityDuringYear4Ledgers with
            ' every ledger whose name contains "TDS", so that method has to run first. With an
            ' empty list the loop body never runs, the grid stays empty and the "No Records Found"
            ' sheet is produced.
            For Each Ledger_Str In Ary_TDSLiabilityDuringYearLedgers
                ' Ledger is rebuilt from the raw list entry on each pass, so the escaping below
                ' never works on an already escaped name from the previous ledger.
                Ledger = Ledger_Str.ToString()
                'If USING ANY SPECIAL CHARACTERS IN LEDGER NAME
                If Ledger.Contains("&") Then
                    Try
                        Ledger = Ledger.Replace("&", "&amp;")
                    Catch ex As Exception
                    End Try

                End If
                ' The name sits between literal double quotes in CHILDOF, so any quote in the name
                ' is removed rather than escaped. For example, a name Ab"c is requested as Abc.
                If Ledger.Contains("""") Then
                    Try
                        Ledger = Ledger.Replace("""", "")
                    Catch ex As Exception
                    End Try
                End If
                ' Each listed accented letter is replaced by an XML numeric character reference
                ' holding its decimal code point. For example, Â, U+00C2, becomes "&#194;". The
                ' tests are separate Ifs, so a name with several listed letters has all of them
                ' rewritten. Letters not in the list, such as é, are sent unchanged.
                If Ledger.Contains("Â") Then
                    Try
                        Ledger = Ledger.Replace("Â", "&#194;")
                    Catch ex As Exception
                    End Try
                End If
                ' Ĉ is U+0108, so its reference is "&#264;". The response fix-up further down
                ' looks for these exact reference strings, so any change to a replacement here
                ' must be matched there.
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
                ' Ẑ is U+1E90, so its reference has four digits, "&#7824;". The response fix-up
                ' tests for this same string.
                If Ledger.Contains("Ẑ") Then
                    Try
                        Ledger = Ledger.Replace("Ẑ", "&#7824;")
                    Catch ex As Exception
                    End Try
                End If
                ' The small letters follow the capitals. For the Latin-1 letters the code point is
                ' 32 higher, so â is "&#226;" against Â at "&#194;". For the others it is 1
                ' higher, so ĉ is "&#265;" against Ĉ at "&#264;".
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
                ' There are 13 capital and 13 small letters in this list, and ẑ is the last one
                ' tested.
                If Ledger.Contains("ẑ") Then
                    Try
                        Ledger = Ledger.Replace("ẑ", "&#7825;")
                    Catch ex As Exception
                    End Try

                Else
                    ' This Else belongs only to the ẑ test and leaves Ledger as it is. Every
                    ' earlier test has already run on its own, whatever this branch does.
                    Ledger = Ledger
                End If
                'request String
                Try
                    ' Dates are sent as day/month/year without zero padding and wrapped in double
                    ' quotes. For example, day 5 and month 3 give "5/3/" followed by the
                    ' four-digit year. The ledger name is also quoted inside CHILDOF.
                    GlobalVariable1.RequestXML = "<ENVELOPE>" &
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
                              "<SVFROMDATE TYPE=""Date"">""" & Dtp_StartDate_Ext.Value.Day & "/" & Dtp_StartDate_Ext.Value.Month & "/" & Dtp_StartDate_Ext.Value.Year & """</SVFROMDATE>" &
                              "<SVTODATE TYPE=""Date"">""" & Dtp_EndDate_Ext.Value.Day & "/" & Dtp_EndDate_Ext.Value.Month & "/" & Dtp_EndDate_Ext.Value.Year & """</SVTODATE>" &
                              "</STATICVARIABLES>" &
                              "<TDL>" &
                              "<TDLMESSAGE>" &
                              "<COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No"">" &
                              "<TYPE>VOUCHERS:LEDGER</TYPE>" &
                              "<CHILDOF>""" & Ledger & """</CHILDOF>" &
                              "<FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH>" &
                              "</COLLECTION>" &
                              "</TDLMESSAGE>" &
                               "</TDL>" &
                              "</DESC>" &
                             "</BODY>" &
                          "</ENVELOPE>"
                    'Send Request to Tally
                    result_Data = Nothing
                    ' This is called only after RequestXML holds this ledger's envelope. If it
                    ' throws, the Catch below ends the whole run, including ledgers not yet
                    ' requested.
                    result_Data = GlobalVariable1.Response_TallyRequest()
                    ' When result_Data is Nothing, Replace throws and this Try swallows it,
                    ' leaving result_Data as Nothing for the check further down.
                    Try
                        ' The test looks for the numeric reference because Ledger was rewritten
                        ' before the request. The replacement hits every "?" and U+FFFD in the
                        ' whole response, not just those in the ledger name. A "&" ledger name
                        ' goes to the Else branch.
                        If Ledger.Contains("&#194;") Then
                            Try
                                ' For example, a reply fragment "?bc TDS" becomes "Âbc TDS" here.
                                ' A "?" elsewhere in the reply, such as in a narration, also
                                ' becomes Â.
                                result_Data = result_Data.Replace("?", "Â")
                            Catch ex As Exception
                            End Try
                            Try
                                ' The second pass maps the replacement character U+FFFD to the
                                ' same letter, so whichever of "?" or U+FFFD the reply contains
                                ' ends up as Â.
                                result_Data = result_Data.Replace("�", "Â")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#264;") Then
                            Try
                                result_Data = result_Data.Replace("?", "Ĉ")
                            Catch ex As Exception
                            End Try
                            Try
                                result_Data = result_Data.Replace("�", "Ĉ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#202;") Then
                            Try
                                result_Data = result_Data.Replace("?", "Ê")
                            Catch ex As Exception
                            End Try
                            Try
                                result_Data = result_Data.Replace("�", "Ê")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#284;") Then
                            Try
                                result_Data = result_Data.Replace("?", "Ĝ")
                            Catch ex As Exception
                            End Try
                            Try
                                result_Data = result_Data.Replace("�", "Ĝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#292;") Then
                            Try
                                result_Data = result_Data.Replace("?", "Ĥ")
                            Catch ex As Exception
                            End Try
                            Try
                                result_Data = result_Data.Replace("�", "Ĥ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#206;") Then
                            Try
                                result_Data = result_Data.Replace("?", "Î")
                            Catch ex As Exception
                            End Try
                            Try
                                result_Data = result_Data.Replace("�", "Î")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#308;") Then
                            Try
                                result_Data = result_Data.Replace("?", "Ĵ")
                            Catch ex As Exception
                            End Try
                            Try
                                result_Data = result_Data.Replace("�", "Ĵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#212;") Then
                            Try
                                ' Only the first matching branch of this chain runs, and capitals
                                ' are tested before small letters. A name holding both Ô and ê
                                ' therefore has every "?" and U+FFFD turned into Ô, and none into
                                ' ê.
                                result_Data = result_Data.Replace("?", "Ô")
                            Catch ex As Exception
                            End Try
                            Try
                                result_Data = result_Data.Replace("�", "Ô")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#348;") Then
                            Try
                                result_Data = result_Data.Replace("?", "Ŝ")
                            Catch ex As Exception
                            End Try
                            Try
                                result_Data = result_Data.Replace("�", "Ŝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#219;") Then
                            Try
                                result_Data = result_Data.Replace("?", "Û")
                            Catch ex As Exception
                            End Try
                            Try
                                result_Data = result_Data.Replace("�", "Û")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#372;") Then
                            Try
                                result_Data = result_Data.Replace("?", "Ŵ")
                            Catch ex As Exception
                            End Try
                            Try
                                result_Data = result_Data.Replace("�", "Ŵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#374;") Then
                            Try
                                result_Data = result_Data.Replace("?", "Ŷ")
                            Catch ex As Exception
                            End Try
                            Try
                                result_Data = result_Data.Replace("�", "Ŷ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#7824;") Then
                            Try
                                result_Data = result_Data.Replace("?", "Ẑ")
                            Catch ex As Exception
                            End Try
                            Try
                                result_Data = result_Data.Replace("�", "Ẑ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#226;") Then
                            Try
                                ' The small-letter branches are reached only when no capital
                                ' reference was found in Ledger.
                                result_Data = result_Data.Replace("?", "â")
                            Catch ex As Exception
                            End Try
                            Try
                                result_Data = result_Data.Replace("�", "â")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#265;") Then
                            Try
                                result_Data = result_Data.Replace("?", "ĉ")
                            Catch ex As Exception
                            End Try
                            Try
                                result_Data = result_Data.Replace("�", "ĉ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#234;") Then
                            Try
                                result_Data = result_Data.Replace("?", "ê")
                            Catch ex As Exception
                            End Try
                            Try
                                result_Data = result_Data.Replace("�", "ê")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#285;") Then
                            Try
                                result_Data = result_Data.Replace("?", "ĝ")
                            Catch ex As Exception
                            End Try
                            Try
                                result_Data = result_Data.Replace("�", "ĝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#293;") Then
                            Try
                                result_Data = result_Data.Replace("?", "ĥ")
                            Catch ex As Exception
                            End Try
                            Try
                                result_Data = result_Data.Replace("�", "ĥ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#238;") Then
                            Try
                                result_Data = result_Data.Replace("?", "î")
                            Catch ex As Exception
                            End Try
                            Try
                                result_Data = result_Data.Replace("�", "î")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#309;") Then
                            Try
                                result_Data = result_Data.Replace("?", "ĵ")
                            Catch ex As Exception
                            End Try
                            Try
                                result_Data = result_Data.Replace("�", "ĵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#244;") Then
                            Try
                                result_Data = result_Data.Replace("?", "ô")
                            Catch ex As Exception
                            End Try
                            Try
                                result_Data = result_Data.Replace("�", "ô")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#349;") Then
                            Try
                                result_Data = result_Data.Replace("?", "ŝ")
                            Catch ex As Exception
                            End Try
                            Try
                                result_Data = result_Data.Replace("�", "ŝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#251;") Then
                            Try
                                result_Data = result_Data.Replace("?", "û")
                            Catch ex As Exception
                            End Try
                            Try
                                result_Data = result_Data.Replace("�", "û")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#373;") Then
                            Try
                                result_Data = result_Data.Replace("?", "ŵ")
                            Catch ex As Exception
                            End Try
                            Try
                                result_Data = result_Data.Replace("�", "ŵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#375;") Then
                            Try
                                result_Data = result_Data.Replace("?", "ŷ")
                            Catch ex As Exception
                            End Try
                            Try
                                result_Data = result_Data.Replace("�", "ŷ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#7825;") Then
                            Try
                                ' ẑ is tested last, so this branch runs only when none of the 25
                                ' earlier references is in Ledger.
                                result_Data = result_Data.Replace("?", "ẑ")
                            Catch ex As Exception
                            End Try
                            Try
                                result_Data = result_Data.Replace("�", "ẑ")
                            Catch ex As Exception
                            End Try
                        Else
                            ' For names without a listed accented character, every "?" anywhere in
                            ' the response text is deleted before parsing.
                            result_Data = result_Data.Replace("?", "")
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        ' HttpReplace runs here and again right after this Try block, so on a
                        ' normal pass it is called twice per ledger. Both calls ignore their own
                        ' failures.
                        GlobalVariable1.HttpReplace()
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    ' A failure while building or sending the request stops the whole run. The
                    ' progress bar is closed, the message is shown and the method returns without
                    ' building a sheet and without reaching EmpRow. Rows gathered for earlier
                    ' ledgers stay in the grid.
                    GlobalVariable1.EndProgressBar()
                    MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception
                End Try
                ' Ledger here is already escaped, so the message shows references such as "&#194;"
                ' in place of accented letters.
                GlobalVariable1.EndProgressBar()
                ' Ledger here is the escaped form, so a name with "&" shows as "&amp;" in the
                ' message.
                WINCER_PF.processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")

                ' ******************For the Purpose of Reading Constructed XML Report File ************************

                If result_Data = Nothing Then
                    ' VB compares a String with Nothing as if Nothing were "". An empty reply
                    ' therefore also takes this branch, and the ledger adds no grid rows.
                    GlobalVariable1.EndProgressBar()
                    Continue For
                Else
                    'USING REGEX TO REMOVE THE SPECIAL CHARACTERS IN XML TAGS BUT NOT TREAT THEM AS SPECIAL CHARACTERS

                    Try
                        ' Assuming result_Data is already defined and contains the input XML data
                        Dim xmlString As String = result_Data
                        ' This strips encoded CR, LF and &quot; entities before loading. Line
                        ' breaks and double quotes inside narrations and names are lost, rather
                        ' than being decoded into the text.
                        Dim tagReplaceRegex As New System.Text.RegularExpressions.Regex("&#13;&#10;|&#10;|&#13;|&quot;", System.Text.RegularExpressions.RegexOptions.Compiled)
                        Dim xmlReplacedTagString As String = tagReplaceRegex.Replace(xmlString, "")
                        ' If the regex step throws, result_Data keeps the unstripped reply, which
                        ' is then parsed as it is.
                        result_Data = xmlReplacedTagString


                    Catch ex As Exception
                    End Try
                    'While Reading Vouchers of Group or Ledger which seemed like something Unicode Characters are coming in the Tally Response xml if you Import the xml into XML DOCUMENT then 
                    'Actually the character is None other thsn SPACE (SPACE in UNICODECHARACTER is" "(WINDOWS-1252-CODEPAGE))
                    Try
                        ' The backslash is integer division, so 1025 \ 205 gives 5. The character
                        ' with code 5 becomes a space before the text is parsed.
                        result_Data = result_Data.Replace(ChrW(1025 \ 205), " ")
                    Catch ex As Exception
                    End Try
                    ' A failure anywhere in parsing or filling, including the fallback file load,
                    ' ends only this ledger's vouchers. Rows already added for it stay in the
                    ' grid, and the loop moves on to the next ledger.
                    Try
                        'Ensure Tally.ini File is having Respective Reports -- Only Respective
                        Dim xmlDoc As New Xml.XmlDocument
                        Try
                            ' If direct parsing fails, GetNewXMLFile is called and the fixed
                            ' test_Db.XML path is loaded instead. A failure there skips this
                            ' ledger's vouchers through the outer Catch.
                            xmlDoc.Load(New System.IO.StringReader(result_Data))
                        Catch ex As Exception
                            GetNewXMLFile(result_Data)
                            ' The fallback always loads the same path under pfFolderPath,
                            ' whichever ledger caused the fallback.
                            xmlDoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                        End Try
                        Dim XMLNodes As XmlNodeList
                        ' The path starts from the root, so only VOUCHER elements directly under
                        ' ENVELOPE/BODY/DATA/COLLECTION are read.
                        XMLNodes = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")
                        ' Each VOUCHER gives at least one grid row, plus one more row for every
                        ' entry after its first.
                        For Each xn As XmlNode In XMLNodes
                            ' These four values are set once per voucher and repeated on every row
                            ' the voucher produces. StartMonthName stays Nothing when DATE is
                            ' missing or empty, and those rows get an empty date cell.
                            Dim Ledger_Name As String = ""
                            Dim Ledger_Grp As String = ""
                            Dim Ledger_Amt As String = ""
                            Dim StartMonthName As String = Nothing
                            'CHECK AND ADD THE NUMBER OF GROUP ENTRIES
                            Try
                                ' Despite their names, Ledger_Name holds the DATE text, Ledger_Grp
                                ' the voucher type and Ledger_Amt the voucher number. If DATE is
                                ' missing, the later two are not read and stay "".
                                Ledger_Name = xn.SelectSingleNode("DATE").InnerText
                                Ledger_Grp = xn.SelectSingleNode("VOUCHERTYPENAME").InnerText
                                Ledger_Amt = xn.SelectSingleNode("VOUCHERNUMBER").InnerText
                            Catch ex As Exception
                            End Try

                            Try
                                ' An empty DATE skips this block. A short DATE makes Substring
                                ' throw in both the Try and
                                ' the Catch. That exception reaches the outer handler and drops
                                ' the remaining vouchers of this ledger.
                                If Ledger_Name IsNot Nothing AndAlso Ledger_Name <> "" Then
                                    ' DATE is read as yyyyMMdd: characters 0-3 are the year, 4-5
                                    ' the month and 6-7 the day. The CDate value is overwritten on
                                    ' the next line. Whether or not it parses, the cell gets day,
                                    ' month name and year. For example, "yyyy0315" becomes "15 " &
                                    ' getMonthName("03") & " yyyy".
                                    StartMonthName = CDate(Ledger_Name.Substring(6, 2) & "/" & Ledger_Name.Substring(4, 2) & "/" & Ledger_Name.Substring(0, 4))

                                    StartMonthName = Ledger_Name.Substring(6, 2) & " " & getMonthName(Ledger_Name.Substring(4, 2)) & " " & Ledger_Name.Substring(0, 4)
                                End If
                            Catch ex As Exception
                                StartMonthName = Ledger_Name.Substring(6, 2) & " " & getMonthName(Ledger_Name.Substring(4, 2)) & " " & Ledger_Name.Substring(0, 4)

                            End Try
                            Try
                                Me.DGV_DisplayExt.Refresh()
                                ' Six columns: 0 date, 1 ledger name, 2 voucher type, 3 voucher
                                ' number, 4 minus amounts, 5 other amounts. The count is set
                                ' before each Rows.Add so cells 0-5 exist.
                                Me.DGV_DisplayExt.ColumnCount = 6
                            Catch ex As Exception
                            End Try
                            ' The first row of each voucher is added here. Later entries add rows
                            ' that repeat the date, type and number.
                            Me.DGV_DisplayExt.Rows.Add()
                            ' RowCount - 1 addresses the row just added. Every later cell write
                            ' for this voucher uses the same expression, so no row may be added
                            ' between Rows.Add and these writes.
                            Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(0).Value = StartMonthName
                            Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(2).Value = Ledger_Grp
                            Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(3).Value = Ledger_Amt

                            ' Count_Row is shared by all three entry lists: LEDGERENTRIES.LIST,
                            ' ALLLEDGERENTRIES.LIST and ACCOUNTINGALLOCATIONS.LIST. Only the very
                            ' first entry across them fills the row added above, and every later
                            ' entry gets a new row. A voucher with no entries keeps one row with
                            ' an empty ledger name and no amount.
                            Dim LedgerNodes3 As XmlNodeList = xn.SelectNodes("LEDGERENTRIES.LIST")
                            Dim Count_Row As Integer = 0
                            For Each LNode3 As XmlNode In LedgerNodes3
                                If Count_Row = 0 Then
                                    Dim LgrName As String = ""
                                    Dim LgrAmount As String = ""
                                    Try
                                        ' A missing LEDGERNAME makes SelectSingleNode return
                                        ' Nothing, and reading InnerText then throws. The Catch
                                        ' leaves both strings "", because AMOUNT is read second. A
                                        ' missing AMOUNT alone keeps the name and leaves the
                                        ' amount "".
                                        LgrName = LNode3.SelectSingleNode("LEDGERNAME").InnerText
                                        LgrAmount = LNode3.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    ' The first entry writes only the ledger name and one amount
                                    ' cell. Date, type and number were already written on this row
                                    ' before the loop.
                                    Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(1).Value = LgrName
                                    ' The minus test matches a minus anywhere in the text. Minus
                                    ' amounts go to column 4 and the rest to column 5. When the
                                    ' text contains "=", only the part after the first "=" is
                                    ' kept. For example, "-1500.00" without "=" becomes "1500.00"
                                    ' in column 4.
                                    If LgrAmount.Contains("-") Then
                                        If LgrAmount.Contains("=") Then
                                            ' Split on "=" returns the pieces between the "="
                                            ' signs, and Trial(1) is the text between the first
                                            ' and the second. For example, "x=-₹ 250" gives
                                            ' Trial(1) "-₹ 250", which the Replace turns into
                                            ' "250".
                                            Dim Trial = LgrAmount.Split("=")
                                            Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(4).Value = Trial(1).Replace("-₹ ", "")
                                        Else
                                            ' Every "-" in the text is removed, not only a leading
                                            ' one. The character filter after the loop reduces
                                            ' whatever else remains.
                                            Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(4).Value = LgrAmount.Replace("-", "")
                                        End If
                                    Else
                                        If LgrAmount.Contains("=") Then
                                            Dim Trial = LgrAmount.Split("=")
                                            ' This removes " ₹ " with a space on both sides. A
                                            ' symbol written without those spaces stays until the
                                            ' digit filter further down.
                                            Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(5).Value = Trial(1).Replace(" ₹ ", "")
                                        Else
                                            ' Text with neither a minus nor "=" is stored
                                            ' unchanged, symbols and commas included, and the
                                            ' cleanup loop after all ledgers reduces it.
                                            Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(5).Value = LgrAmount
                                        End If
                                    End If
                                Else
                                    ' A later entry of the same voucher gets a new row that copies
                                    ' the voucher's date, type and number. Each pasted row can
                                    ' then be read on its own.
                                    Try
                                        Me.DGV_DisplayExt.Refresh()
                                        Me.DGV_DisplayExt.ColumnCount = 6
                                    Catch ex As Exception
                                    End Try
                                    Me.DGV_DisplayExt.Rows.Add()
                                    Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(0).Value = StartMonthName
                                    Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(2).Value = Ledger_Grp
                                    Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(3).Value = Ledger_Amt
                                    Dim LgrName As String = ""
                                    Dim LgrAmount As String = ""
                                    Try
                                        LgrName = LNode3.SelectSingleNode("LEDGERNAME").InnerText
                                        LgrAmount = LNode3.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(1).Value = LgrName
                                    If LgrAmount.Contains("-") Then
                                        If LgrAmount.Contains("=") Then
                                            Dim Trial = LgrAmount.Split("=")
                                            Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(4).Value = Trial(1).Replace("-₹ ", "")
                                        Else
                                            Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(4).Value = LgrAmount.Replace("-", "")
                                        End If
                                    Else
                                        If LgrAmount.Contains("=") Then
                                            Dim Trial = LgrAmount.Split("=")
                                            Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(5).Value = Trial(1).Replace(" ₹ ", "")
                                        Else
                                            Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(5).Value = LgrAmount
                                        End If
                                    End If
                                End If
                                ' Count_Row rises by one per entry, whichever list the entry came
                                ' from. After this loop it equals the number of LEDGERENTRIES.LIST
                                ' entries, and the next two lists continue from that count.
                                Count_Row = Count_Row + 1
                            Next

                            Try
                                ' The path is relative to the voucher node, so only
                                ' ALLLEDGERENTRIES.LIST elements directly under this VOUCHER are
                                ' read.
                                Dim LedgerNodes As XmlNodeList = xn.SelectNodes("ALLLEDGERENTRIES.LIST")
                                For Each LNode As XmlNode In LedgerNodes

                                    If Count_Row = 0 Then
                                        Dim LgrName As String = ""
                                        Dim LgrAmount As String = ""
                                        Try
                                            LgrName = LNode.SelectSingleNode("LEDGERNAME").InnerText
                                            LgrAmount = LNode.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception
                                        End Try
                                        Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(1).Value = LgrName
                                        ' This amount handling is repeated in six places in this
                                        ' method: the first-row and new-row branches of each of
                                        ' the three entry lists. A change to how amounts are split
                                        ' or stripped has to be made in all six to keep columns 4
                                        ' and 5 consistent.
                                        If LgrAmount.Contains("-") Then
                                            If LgrAmount.Contains("=") Then
                                                Dim Trial = LgrAmount.Split("=")
                                                Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(4).Value = Trial(1).Replace("-₹ ", "")
                                            Else
                                                Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(4).Value = LgrAmount.Replace("-", "")
                                            End If
                                        Else
                                            If LgrAmount.Contains("=") Then
                                                Dim Trial = LgrAmount.Split("=")
                                                Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(5).Value = Trial(1).Replace(" ₹ ", "")
                                            Else
                                                Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(5).Value = LgrAmount
                                            End If
                                        End If
                                    Else
                                        Try
                                            Me.DGV_DisplayExt.Refresh()
                                            Me.DGV_DisplayExt.ColumnCount = 6
                                        Catch ex As Exception
                                        End Try
                                        Me.DGV_DisplayExt.Rows.Add()
                                        Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(0).Value = StartMonthName
                                        Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(2).Value = Ledger_Grp
                                        Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(3).Value = Ledger_Amt

                                        Dim LgrName As String = ""
                                        Dim LgrAmount As String = ""
                                        Try
                                            LgrName = LNode.SelectSingleNode("LEDGERNAME").InnerText
                                            LgrAmount = LNode.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception
                                        End Try
                                        Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(1).Value = LgrName
                                        If LgrAmount.Contains("-") Then
                                            If LgrAmount.Contains("=") Then
                                                Dim Trial = LgrAmount.Split("=")
                                                Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(4).Value = Trial(1).Replace("-₹ ", "")
                                            Else
                                                Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(4).Value = LgrAmount.Replace("-", "")
                                            End If
                                        Else
                                            If LgrAmount.Contains("=") Then
                                                Dim Trial = LgrAmount.Split("=")
                                                Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(5).Value = Trial(1).Replace(" ₹ ", "")
                                            Else
                                                Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(5).Value = LgrAmount
                                            End If
                                        End If
                                    End If
                                    Count_Row = Count_Row + 1
                                Next

                            Catch ex As Exception
                            End Try
                            Try
                                ' The path goes through every ALLINVENTORYENTRIES.LIST of the
                                ' voucher, so allocations from all inventory lines form one list
                                ' in document order.
                                Dim LedgerNodes2 As XmlNodeList = xn.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                                For Each LNode2 As XmlNode In LedgerNodes2
                                    ' Count_Row is still 0 here only when the voucher had no
                                    ' ledger entries. In that case its first allocation fills the
                                    ' voucher's first row.
                                    If Count_Row = 0 Then
                                        Dim LgrName As String = ""
                                        Dim LgrAmount As String = ""
                                        Try
                                            LgrName = LNode2.SelectSingleNode("LEDGERNAME").InnerText
                                            LgrAmount = LNode2.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception
                                        End Try
                                        Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(1).Value = LgrName
                                        If LgrAmount.Contains("-") Then
                                            If LgrAmount.Contains("=") Then
                                                Dim Trial = LgrAmount.Split("=")
                                                Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(4).Value = Trial(1).Replace("-₹ ", "")
                                            Else
                                                Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(4).Value = LgrAmount.Replace("-", "")
                                            End If
                                        Else
                                            If LgrAmount.Contains("=") Then
                                                Dim Trial = LgrAmount.Split("=")
                                                Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(5).Value = Trial(1).Replace(" ₹ ", "")
                                            Else
                                                Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(5).Value = LgrAmount
                                            End If
                                        End If
                                    Else
                                        Try
                                            Me.DGV_DisplayExt.Refresh()
                                            Me.DGV_DisplayExt.ColumnCount = 6
                                        Catch ex As Exception
                                        End Try
                                        Me.DGV_DisplayExt.Rows.Add()
                                        Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(0).Value = StartMonthName
                                        Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(2).Value = Ledger_Grp
                                        Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(3).Value = Ledger_Amt
                                        Dim LgrName As String = ""
                                        Dim LgrAmount As String = ""
                                        Try
                                            LgrName = LNode2.SelectSingleNode("LEDGERNAME").InnerText
                                            LgrAmount = LNode2.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception
                                        End Try
                                        Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(1).Value = LgrName
                                        If LgrAmount.Contains("-") Then
                                            If LgrAmount.Contains("=") Then
                                                Dim Trial = LgrAmount.Split("=")
                                                Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(4).Value = Trial(1).Replace("-₹ ", "")
                                            Else
                                                Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(4).Value = LgrAmount.Replace("-", "")
                                            End If
                                        Else
                                            If LgrAmount.Contains("=") Then
                                                Dim Trial = LgrAmount.Split("=")
                                                Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(5).Value = Trial(1).Replace(" ₹ ", "")
                                            Else
                                                Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(5).Value = LgrAmount
                                            End If
                                        End If
                                    End If
                                    Count_Row = Count_Row + 1
                                Next
                            Catch ex As Exception
                            End Try

                        Next


                    Catch ex As Exception
                    End Try
                End If
            Next

            'REMOVE ALL '-' & '+' values otherthan NUMBER
            Try
                ' The cleanup keeps only digits and "." in columns 4 and 5. For example, "₹
                ' 1,500.00" becomes "1500.00". Commas, signs and currency symbols are all removed,
                ' and the values stay strings.
                Dim rows As Integer = DGV_DisplayExt.Rows.Count - 1

                ' Rows are walked by index from 0 to Count - 1. A cell that was never written,
                ' such as column 4 on an entry without a minus, is Nothing and is skipped.
                For i As Integer = 0 To rows Step 1
                    If DGV_DisplayExt.Rows(i).Cells(4).Value IsNot Nothing Then
                        ' ToString lets a value of any type be cleaned. The minus removal here is
                        ' also covered by the character filter just below.
                        DGV_DisplayExt.Rows(i).Cells(4).Value = DGV_DisplayExt.Rows(i).Cells(4).Value.ToString().Replace("-", "")
                        ' The Object cell value is converted to String by VB's implicit conversion
                        ' before the filter runs.
                        Dim Str_4 As String = DGV_DisplayExt.Rows(i).Cells(4).Value
                        ' Comparing with Nothing treats "" as Nothing, so an empty string skips
                        ' the filter and is written back as "".
                        If Str_4 <> Nothing Then
                            ' For Each reads Str_4 once at the start, so reassigning Str_4 inside
                            ' the loop does not change what is being enumerated. Replace removes
                            ' every copy of the character at once.
                            For Each c1 As Char In Str_4
                                Select Case c1
                                    Case "0"c To "9"c, "."c
                                    Case Else
                                        ' For example, "12.50 Dr" loses " ", "D" and "r" and ends
                                        ' as "12.50". A value made only of symbols ends as "".
                                        Str_4 = Str_4.Replace(c1, String.Empty)
                                End Select
                            Next
                        End If
                        DGV_DisplayExt.Rows(i).Cells(4).Value = Str_4
                    End If
                    If DGV_DisplayExt.Rows(i).Cells(5).Value IsNot Nothing Then
                        ' Column 5 goes through the same filter without the separate minus
                        ' removal. A "-" here is still dropped, because it is neither a digit nor
                        ' a point.
                        Dim Str_5 As String = DGV_DisplayExt.Rows(i).Cells(5).Value
                        If Str_5 <> Nothing Then
                            For Each c1 As Char In Str_5
                                Select Case c1
                                    Case "0"c To "9"c, "."c
                                    Case Else
                                        Str_5 = Str_5.Replace(c1, String.Empty)
                                End Select
                            Next
                        End If
                        DGV_DisplayExt.Rows(i).Cells(5).Value = Str_5
                    End If

                Next
            Catch ex As Exception
            End Try


            ' These alignments affect only the grid's own display. The sheet's alignment is set
            ' separately after the paste.
            DGV_DisplayExt.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_DisplayExt.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            ' GFName is set before the branch, so it holds this report's name whether or not rows
            ' were found.
            GFName = "TDSLiabilityDuringYear"

            ' With no rows, a sheet reading "No Records Found" is still added. Exit Sub then skips
            ' EmpRow and the AutoFilter call at the end.
            If DGV_DisplayExt.RowCount = 0 Then

                ' The progress bar is closed here because the Exit Sub below skips the later
                ' EndProgressBar call on the export path.
                GlobalVariable1.EndProgressBar()

                Try
                    Dim wb As Object
                    ' With only the After argument given, the new sheet goes right after the
                    ' active sheet and becomes the active sheet. Every later ActiveSheet call
                    ' depends on that.
                    wb = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                    ' GF is passed to ListOfSheetNames, and the name it returns is stored in
                    ' SheetFileName before the rename is tried.
                    Dim GF As String = "TDSLiabilityDuringYear"
                    Try
                        ' If renaming throws, for example because the workbook already has a sheet
                        ' with that name, the sheet keeps the default name Excel gave it.
                        SheetFileName = GlobalVariable1.ListOfSheetNames(GF)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName ' Look to see if the workbook already contains this worksheet name
                    Catch
                    End Try

                    ' Selecting the whole sheet makes the bold setting below apply to every cell,
                    ' not just A1.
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

                ' objNewWB receives the added sheet, but the code below reaches that sheet through
                ' ActiveSheet.
                Dim objNewWB As Object
                Dim objNewWS As Object
                Dim xlRange As Object
                objNewWB = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim GF As String = "TDSLiabilityDuringYear"
                Try
                    ' If ListOfSheetNames or the rename throws, the sheet keeps Excel's default
                    ' name and the export still goes on.
                    SheetFileName = GlobalVariable1.ListOfSheetNames(GF)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName ' Look to see if the workbook already contains this worksheet name
                Catch
                End Try

                Try
                    ' Delimiters runs after the new sheet is active and before any header or
                    ' paste, and its failure is ignored.
                    GlobalVariable1.Delimiters()
                Catch ex As Exception
                End Try
                For c As Integer = 0 To Me.DGV_DisplayExt.Columns.Count - 1 Step 1
                    ' Row 1 gets the grid's column header texts in the same order as the pasted
                    ' columns.
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, c + 1) = DGV_DisplayExt.Columns(c).HeaderText.ToString()

                Next c
                objNewWS = Globals.ThisAddIn.Application.ActiveSheet
                Dim misValue As Object = System.Reflection.Missing.Value
                xlRange = objNewWS
                ' Missing.Value fills the optional second argument, so Range means A1 alone, and
                ' EntireRow widens it to the whole of row 1.
                xlRange.Range("A1", misValue).EntireRow.Font.Bold = True
                ' Copying without header text lets row 1 keep the headers written above. The paste
                ' at A3 leaves row 2 empty between headers and data. The user's clipboard text is
                ' replaced.
                DGV_DisplayExt.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                ' SelectAll marks every cell, so GetClipboardContent covers every row and all six
                ' columns.
                Me.DGV_DisplayExt.SelectAll()
                ' The grid is known to have rows here and SelectAll has just run, so there is
                ' content to copy.
                Dim ClipText As String = TryCast(Me.DGV_DisplayExt.GetClipboardContent.GetData(DataFormats.UnicodeText), String)
                ' Clipboard.SetText throws on a null or empty string. That exception would go to
                ' the outer Catch and leave the new sheet with headers only.
                Clipboard.SetText(ClipText, System.Windows.Forms.TextDataFormat.UnicodeText)
                Globals.ThisAddIn.Application.ActiveSheet.Range("A3").Select()
                ' The copied text is tab-separated with one line per grid row. Pasting it at A3
                ' spreads the six grid columns over A to F, starting at row 3.
                Globals.ThisAddIn.Application.ActiveSheet.Paste()
                xlRange = Nothing
                ' After releaseObject1 receives the sheet reference, later steps reach the sheet
                ' again through Application.ActiveSheet.
                releaseObject1(objNewWS)


                ' Tab colour index 33 is the same value SupplierWithBillWiseNo uses for its sheet.
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                ' Column A is left-aligned here but set to right-aligned further down, and the
                ' later setting replaces this one.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                ' Selecting row 2 before FreezePanes freezes the panes above it, so header row 1
                ' stays visible while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                ' Row 1 is centred and bold here. The later column-wide alignment settings for A,
                ' D, E and F also reach the header cells in those columns.
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Dim Num_Case_Field As Object
                ' Any column wider than 80 after autofit is capped at 80 and set to wrap text, so
                ' long narrations do not stretch the sheet.
                For Num_Case_Field = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    ' Each used column is selected in turn, and its width is read from the
                    ' selection. For example, a width of 95 after autofit is cut to 80 and
                    ' wrapped, while 60 is left as it is.
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, Num_Case_Field + 1).entirecolumn.select
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, Num_Case_Field + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, Num_Case_Field + 1).Select()
                Next
                Try
                    ' Going through A2 to the whole column makes column A right-aligned,
                    ' overriding the left alignment set earlier. Cells on the Application act on
                    ' the active sheet, so columns D, E and F are right-aligned as well.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    ' Cells(1, 4) is column D, which holds the voucher numbers pasted from grid
                    ' column 3.
                    Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.Cells(1, 1).select
                Catch ex As Exception

                End Try
                Try
                    ' Columns E and F hold the debit and credit amounts pasted from grid columns 4
                    ' and 5.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select()
                    ' The built-in "Comma" style is applied to the whole of columns E and F,
                    ' header cells included.
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                ' On the export path, the progress display is closed only after the sheet has been
                ' formatted.
                GlobalVariable1.EndProgressBar()
                Try
                    ' The fallback XML file is deleted only on this path, after the grid has
                    ' produced rows.
                    If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") = True Then
                        System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                    End If
                Catch ex As Exception
                End Try

                ' FreezeHeaderRow runs after the panes were already frozen at row 2 earlier in
                ' this branch.
                GlobalVariable1.FreezeHeaderRow()
                Try

                    ' HormoniseColName runs after all formatting, and its failure does not stop
                    ' the export.
                    HormoniseColName()
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            End If
        Catch ex As Exception
            ' Any unhandled failure still turns screen updating and alerts back on before the
            ' final steps run.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
        Try
            ' EmpRow runs after the export branch finishes and after the outer Catch, on whichever
            ' sheet is then active. It does not run after either Exit Sub inside the Try.
            EmpRow()
        Catch ex As Exception
        End Try
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' Called without arguments, AutoFilter toggles the filter arrows on the region around
            ' A1.
            Globals.ThisAddIn.Application.Selection.AutoFilter()
        Catch ex As Exception
        End Try
    End Sub

#End Region

End Class
