' For every ledger checked in Chk_SelectLedger, the method builds an XML export request for that
' ledger's vouchers between the two picker dates and sends it through GlobalVariable1. It then
' repairs and strips the reply text and turns each VOUCHER node into rows of DGV_DisplayExt, one
' row per ledger entry, with amounts containing a minus sign in column 4 and all others in column
' 5. Rows from every ledger collect in the same grid; after the loop the amount cells are cut down
' to digits and dots, and the grid is copied through the clipboard onto a new worksheet in the
' active workbook. The sheet is then formatted, passed to helper clean-up methods, sorted on
' columns A, C, D, E and F, and given an AutoFilter. State is shared through members and globals:
' Ledger holds the escaped name, GlobalVariable1.RequestXML is filled right before the
' argument-less Response_TallyRequest call, and a fallback file test_Db.XML under pfFolderPath is
' read when a reply will not parse and deleted near the end.
Imports Microsoft.Office.Interop
Imports Microsoft.Win32.TaskScheduler
Imports System.Net.Mail
Imports Microsoft.Office.Interop.Excel.Constants
Imports Microsoft.Office.Interop.Excel.XlVAlign
Imports Microsoft.Office.Interop.Excel.XlHAlign
Imports Microsoft.Office.Interop.Excel.XlSortOn
Imports Microsoft.Office.Interop.Excel.XlSortOrder
Imports Microsoft.Office.Interop.Excel.XlSortDataOption
Imports Microsoft.Office.Interop.Excel.XlYesNoGuess
Imports Microsoft.Office.Interop.Excel.XlSortMethod
Imports System.Text.RegularExpressions
Imports System.Xml
Imports WINCER_PF

Partial Public Class Frm_SalesRegisters_Columnar
    Inherits System.Windows.Forms.Form

    'Sales Registers Start start
    Private Sub SalesRegistersColumnar()
        ' With nothing checked, the method leaves before the progress display is shown or any
        ' Excel setting is changed, so there is nothing to restore on this path.
        If Chk_SelectLedger.CheckedItems.Count = 0 Then
            MessageBox.Show("Please Enter/ Select a ledger name", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        ' Screen updating and alerts stay off for the whole extraction. Every early exit after
        ' this point sets ScreenUpdating back to True itself, because Exit Sub inside the Try
        ' skips all the restore steps that follow the End Try.
        processThread.Show("Extracting the Results...Please wait...")
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        Try
            ' Only the date parts are compared, so the time of day held by either picker has no
            ' effect. A start date equal to the end date passes and requests a single day.
            If Ext_StrDate.Value.Date > Ext_EndDate.Value.Date Then
                EndProgressBar()
                MessageBox.Show("Check the Start and End Period dates.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End If
            ' The progress bar covers the request stage for the first ledger. It is ended after
            ' each reply and a new processThread message is shown per ledger.
            StartProgressBar1()
            Dim aString As String = Nothing
            ' RequestXML is cleared once before the loop; each ledger overwrites it with a
            ' complete envelope, so no text from an earlier ledger is carried into a later
            ' request.
            GlobalVariable1.RequestXML = Nothing
            ' Each checked ledger gets its own request and reply. Rows from all ledgers are
            ' appended to DGV_DisplayExt, which this method never clears, so the finished sheet
            ' holds one combined register for every selected ledger.
            For Each lItem As Object In Chk_SelectLedger.CheckedItems
                ' Ledger is a class member. After the branches below it holds the escaped name, so
                ' the progress message further down shows text like "A &amp; B" rather than "A &
                ' B".
                Ledger = lItem.ToString
                ' The ledger name is placed inside the XML request, so "&", "<" and ">" must become
                ' "&amp;", "&lt;" and "&gt;" or the envelope would not parse. A double quote is
                ' removed because the name is wrapped in quotes inside CHILDOF. Accented capitals and
                ' small letters become numeric character references, for example "ê" becomes
                ' "&#234;". Each check below runs in turn, so every listed character found is
                ' converted.
                If Ledger.Contains("&") Then
                    Try
                        Ledger = Ledger.Replace("&", "&amp;")
                    Catch ex As Exception
                    End Try
                End If
                ' This runs after the "&" step on purpose: escaping "&" later would turn the "&"
                ' inside "&lt;" into "&amp;lt;". Traced through: "A<B" becomes "A&lt;B", and
                ' "A&B<C" becomes "A&amp;B&lt;C".
                Ledger = Ledger.Replace("<", "&lt;").Replace(">", "&gt;")
                ' Each Contains check only decides whether Replace is called; String.Replace with
                ' no match returns the text unchanged, so the checks do not alter the result. The
                ' Try blocks swallow any exception and keep the previous value of Ledger.
                If Ledger.Contains(Chr(34)) Then
                    Try
                        Ledger = Ledger.Replace(Chr(34), "")
                    Catch ex As Exception
                    End Try
                End If
                ' Capital letters are handled first, then the matching small letters, each in its
                ' own check. A name can contain several of these letters and every one is
                ' converted, because no check stops the ones after it.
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
                ' Small letters follow the same pattern as the capitals above. Their references
                ' differ from the capitals' references, so for example "Â" and "â" give "&#194;"
                ' and "&#226;" and can be told apart in the reply-repair chain below.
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
                ' The Else belongs only to this last check. Assigning Ledger to itself leaves the
                ' value unchanged, so names without "ẑ" keep every conversion already made above.
                If Ledger.Contains("ẑ") Then
                    Try
                        Ledger = Ledger.Replace("ẑ", "&#7825;")
                    Catch ex As Exception
                    End Try
                Else
                    Ledger = Ledger
                End If

                Try
                    ' The envelope asks for an export of the collection "Vouchers of Party" and
                    ' defines that collection inline in the TDL section: vouchers of type
                    ' VOUCHERS:LEDGER that are children of the quoted, escaped ledger name, with
                    ' the listed fields fetched. The dates are written as day/month/year without
                    ' zero padding and wrapped in quotes, so day 5 of month 4 becomes "5/4/"
                    ' followed by the four-digit year. EXPLODEFLAG and the XML export format are
                    ' set as static variables for the request.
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
                "<SVFROMDATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Chr(34) & Ext_StrDate.Value.Day & "/" & Ext_StrDate.Value.Month & "/" & Ext_StrDate.Value.Year & Chr(34) & "</SVFROMDATE>" &
                "<SVTODATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Chr(34) & Ext_EndDate.Value.Day & "/" & Ext_EndDate.Value.Month & "/" & Ext_EndDate.Value.Year & Chr(34) & "</SVTODATE>" &
                "</STATICVARIABLES>" &
                "<TDL>" &
                "<TDLMESSAGE>" &
                "<COLLECTION NAME=" & Chr(34) & "Vouchers of Party" & Chr(34) & " ISMODIFY=" & Chr(34) & "No" & Chr(34) & ">" &
                "<TYPE>VOUCHERS:LEDGER</TYPE>" &
                "<CHILDOF>" & Chr(34) & Ledger & Chr(34) & "</CHILDOF>" &
                "<FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH>" &
                "</COLLECTION>" &
                "</TDLMESSAGE>" &
                "</TDL>" &
                "</DESC>" &
                "</BODY>" &
                "</ENVELOPE>"

                    ' aString is reset so that a value from the previous ledger can never survive
                    ' into this ledger's parsing.
                    aString = Nothing
                    ' If this call throws, control jumps to the outer Catch below, which ends the
                    ' whole method, so ledgers after this one are not read at all.
                    aString = GlobalVariable1.Response_TallyRequest()

                    ' If the reply is Nothing, the first Replace throws, the matching Catch keeps
                    ' aString as Nothing, and the empty-reply check further down then skips this
                    ' ledger.
                    Try
                        ' The reply is repaired using the escaped name that was sent. For example,
                        ' if "&#202;" was sent, every "?" and every U+FFFD replacement character
                        ' anywhere in the reply becomes "Ê", not just those inside the ledger
                        ' name. When no accented reference was sent, the Else branch deletes every
                        ' "?" in the whole reply.
                        If Ledger.Contains("&#194;") Then
                            Try
                                ' Only the first matching branch of this ElseIf chain runs. For a
                                ' name holding both "Ê" and "â", "&#202;" is tested before
                                ' "&#226;", so every "?" and replacement character in the reply
                                ' becomes "Ê".
                                aString = aString.Replace("?", "Â")
                            Catch ex As Exception

                            End Try
                            Try
                                ' U+FFFD is the character a text decoder puts in place of bytes it
                                ' cannot map. It is replaced by the same letter as "?" because
                                ' either can stand in the reply for the accented letter of the
                                ' ledger name.
                                aString = aString.Replace("�", "Â")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#264;") Then
                            Try
                                aString = aString.Replace("?", "Ĉ")
                            Catch ex As Exception

                            End Try
                            Try
                                aString = aString.Replace("�", "Ĉ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#202;") Then
                            Try
                                aString = aString.Replace("?", "Ê")
                            Catch ex As Exception

                            End Try
                            Try
                                aString = aString.Replace("�", "Ê")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#284;") Then
                            Try
                                aString = aString.Replace("?", "Ĝ")
                            Catch ex As Exception

                            End Try
                            Try
                                aString = aString.Replace("�", "Ĝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#292;") Then
                            Try
                                aString = aString.Replace("?", "Ĥ")
                            Catch ex As Exception

                            End Try
                            Try
                                aString = aString.Replace("�", "Ĥ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#206;") Then
                            Try
                                aString = aString.Replace("?", "Î")
                            Catch ex As Exception

                            End Try
                            Try
                                aString = aString.Replace("�", "Î")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#308;") Then
                            Try
                                aString = aString.Replace("?", "Ĵ")
                            Catch ex As Exception

                            End Try
                            Try
                                aString = aString.Replace("�", "Ĵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#212;") Then
                            Try
                                aString = aString.Replace("?", "Ô")
                            Catch ex As Exception

                            End Try
                            Try
                                aString = aString.Replace("�", "Ô")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#348;") Then
                            Try
                                aString = aString.Replace("?", "Ŝ")
                            Catch ex As Exception

                            End Try
                            Try
                                aString = aString.Replace("�", "Ŝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#219;") Then
                            Try
                                aString = aString.Replace("?", "Û")
                            Catch ex As Exception

                            End Try
                            Try
                                aString = aString.Replace("�", "Û")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#372;") Then
                            Try
                                aString = aString.Replace("?", "Ŵ")
                            Catch ex As Exception

                            End Try
                            Try
                                aString = aString.Replace("�", "Ŵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#374;") Then
                            Try
                                aString = aString.Replace("?", "Ŷ")
                            Catch ex As Exception

                            End Try
                            Try
                                aString = aString.Replace("�", "Ŷ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#7824;") Then
                            Try
                                aString = aString.Replace("?", "Ẑ")
                            Catch ex As Exception

                            End Try
                            Try
                                aString = aString.Replace("�", "Ẑ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#226;") Then
                            Try
                                aString = aString.Replace("?", "â")
                            Catch ex As Exception

                            End Try
                            Try
                                aString = aString.Replace("�", "â")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#265;") Then
                            Try
                                aString = aString.Replace("?", "ĉ")
                            Catch ex As Exception

                            End Try
                            Try
                                aString = aString.Replace("�", "ĉ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#234;") Then
                            Try
                                aString = aString.Replace("?", "ê")
                            Catch ex As Exception

                            End Try
                            Try
                                aString = aString.Replace("�", "ê")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#285;") Then
                            Try
                                aString = aString.Replace("?", "ĝ")
                            Catch ex As Exception

                            End Try
                            Try
                                aString = aString.Replace("�", "ĝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#293;") Then
                            Try
                                aString = aString.Replace("?", "ĥ")
                            Catch ex As Exception

                            End Try
                            Try
                                aString = aString.Replace("�", "ĥ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#238;") Then
                            Try
                                aString = aString.Replace("?", "î")
                            Catch ex As Exception

                            End Try
                            Try
                                aString = aString.Replace("�", "î")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#309;") Then
                            Try
                                aString = aString.Replace("?", "ĵ")
                            Catch ex As Exception

                            End Try
                            Try
                                aString = aString.Replace("�", "ĵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#244;") Then
                            Try
                                aString = aString.Replace("?", "ô")
                            Catch ex As Exception

                            End Try
                            Try
                                aString = aString.Replace("�", "ô")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#349;") Then
                            Try
                                aString = aString.Replace("?", "ŝ")
                            Catch ex As Exception

                            End Try
                            Try
                                aString = aString.Replace("�", "ŝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#251;") Then
                            Try
                                aString = aString.Replace("?", "û")
                            Catch ex As Exception

                            End Try
                            Try
                                aString = aString.Replace("�", "û")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#373;") Then
                            Try
                                aString = aString.Replace("?", "ŵ")
                            Catch ex As Exception

                            End Try
                            Try
                                aString = aString.Replace("�", "ŵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#375;") Then
                            Try
                                aString = aString.Replace("?", "ŷ")
                            Catch ex As Exception

                            End Try
                            Try
                                aString = aString.Replace("�", "ŷ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#7825;") Then
                            Try
                                aString = aString.Replace("?", "ẑ")
                            Catch ex As Exception

                            End Try
                            Try
                                aString = aString.Replace("�", "ẑ")
                            Catch ex As Exception

                            End Try
                        Else
                            ' This branch runs only when none of the references above were sent,
                            ' which covers plain names and names whose only escapes are "&amp;",
                            ' "&lt;" or "&gt;".
                            aString = aString.Replace("?", "")
                        End If
                    Catch ex As Exception

                    End Try

                    Try
                        ' Any error from HttpReplace is ignored. The same call is made again right
                        ' after this block, so on a successful reply it runs twice for each
                        ' ledger.
                        GlobalVariable1.HttpReplace()
                    Catch ex As Exception

                    End Try
                Catch ex As Exception
                    ' This handler covers building the envelope and the request call. It closes
                    ' the progress display, shows the message and ends the method, leaving later
                    ' ledgers unread and DisplayAlerts still off.
                    EndProgressBar()
                    MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try

                Try
                    ' This call is outside the request Try block; any error from it is ignored,
                    ' like the call above.
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try

                ' The request-stage progress display is closed before the per-ledger message is
                ' shown, so only one processThread message is visible at a time.
                EndProgressBar()

                processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")

                ' In Visual Basic, "=" with Nothing is also true for an empty string. An empty
                ' reply for a ledger skips that ledger, and the remaining ledgers are still
                ' read.
                If aString = Nothing Then
                    EndProgressBar()
                    Continue For
                End If
                Try
                    Dim str2 As String = aString
                    Dim searchtext2 As Regex
                    ' Encoded CR/LF pairs, single line breaks and "&quot;" are removed across the
                    ' whole reply. Multi-line narrations therefore do not split values, but quotes
                    ' disappear from every value, not just from names.
                    searchtext2 = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    ' The pattern lists the two-reference CR/LF pair before the single references,
                    ' so a Windows line break is removed as one match. The result then replaces
                    ' aString for all later steps.
                    Dim ss2 As String = searchtext2.Replace(str2, "")
                    aString = ss2
                Catch ex As Exception
                End Try
                Try
                    ' Character 5 is a control character that XML 1.0 does not allow, so leaving
                    ' it in would make the parse below throw on this reply.
                    aString = aString.Replace(Chr(5), "")
                Catch ex As Exception

                End Try
                Try
                    ' The reply is first parsed straight from memory. Only when that fails is the
                    ' fallback file used.
                    Dim doc2 As New System.Xml.XmlDocument()
                    Try
                        doc2.Load(New System.IO.StringReader(aString))
                    Catch ex As Exception
                        ' GetNewXMLFile is handed the cleaned reply, and the document is then
                        ' loaded from test_Db.XML under pfFolderPath; that file is deleted near
                        ' the end of the method. If this second load also fails, the exception
                        ' reaches the handler at the end of this ledger's block, which reports it
                        ' and moves on to the next ledger.
                        GetNewXMLFile(aString)
                        doc2.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                    End Try
                    ' The path is absolute from the root, so only VOUCHER nodes directly under
                    ' ENVELOPE/BODY/DATA/COLLECTION are read. If nothing matches, the list is
                    ' empty and this ledger adds no rows.
                    Dim node2 As XmlNodeList = doc2.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")

                    For Each ledName As Xml.XmlNode In node2
                        ' These defaults are what reaches the grid when a field is missing: empty
                        ' text for date, type and number, and "NO" for the optional flag.
                        Dim xDate, xVchType, xVchNo As String
                        xDate = ""
                        xVchType = ""
                        xVchNo = ""

                        Dim dtmNEW2 As String = Nothing
                        Dim isOP As String = "NO"
                        ' Fields are read in order, and a missing element makes SelectSingleNode
                        ' return Nothing so .InnerText throws. The Catch keeps whatever was read
                        ' before the failure: if VOUCHERNUMBER is missing, the date and type are
                        ' kept, the number stays "" and the optional flag is never read.
                        Try
                            xDate = ledName.SelectSingleNode("DATE").InnerText
                            xVchType = ledName.SelectSingleNode("VOUCHERTYPENAME").InnerText
                            Try
                                ' Continue For moves on to the next voucher, so vouchers of type
                                ' "Attendance" add no rows at all.
                                If xVchType = "Attendance" Then
                                    Continue For
                                End If
                            Catch ex As Exception

                            End Try
                            xVchNo = ledName.SelectSingleNode("VOUCHERNUMBER").InnerText
                            isOP = ledName.SelectSingleNode("ISOPTIONAL").InnerText

                            ' The comparison ignores case, so "Yes", "YES" and "yes" all mark the
                            ' voucher. A voucher number "12" is then shown as "(Optional) 12", and
                            ' that text also goes into column 3 for every row of this voucher.
                            If LCase(isOP) = LCase("Yes") Then
                                xVchNo = "(Optional) " & xVchNo
                            End If
                        Catch ex As Exception

                        End Try

                        Try
                            ' DATE is read as eight digits: year from positions 0–3, month from
                            ' 4–5, day from 6–7. CDate only tests that the parts make a valid date
                            ' and its result is overwritten on the next line with day, month name
                            ' and year, for example "07 " & getMonthName("11") & " " & year. If
                            ' CDate throws, the Catch builds the same text anyway. A DATE shorter
                            ' than eight characters leaves dtmNEW2 as Nothing, and the date cell
                            ' stays empty.
                            If xDate IsNot Nothing AndAlso xDate.Length >= 8 Then
                                dtmNEW2 = CDate(xDate.Substring(6, 2) & "/" & xDate.Substring(4, 2) & "/" & xDate.Substring(0, 4))
                                dtmNEW2 = xDate.Substring(6, 2) & " " & getMonthName(xDate.Substring(4, 2)) & " " & xDate.Substring(0, 4)
                            End If
                        Catch ex As Exception
                            dtmNEW2 = xDate.Substring(6, 2) & " " & getMonthName(xDate.Substring(4, 2)) & " " & xDate.Substring(0, 4)
                        End Try

                        ' ColumnCount is forced to 6 before each row is added, so the cell indexes
                        ' used below (0 date, 1 ledger name, 2 voucher type, 3 voucher number, 4
                        ' and 5 amounts) always exist. Errors here are ignored and the row is
                        ' still added.
                        Try
                            DGV_DisplayExt.Refresh()
                            DGV_DisplayExt.ColumnCount = 6
                        Catch ex As Exception

                        End Try
                        ' The voucher's first row is created here with date, type and number; its
                        ' ledger name and amount are filled in by the first entry found in any of
                        ' the three entry lists below.
                        DGV_DisplayExt.Rows.Add()
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = dtmNEW2
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = xVchType
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = xVchNo

                        ' Resp counts entries across all three lists for this voucher. Only the
                        ' first entry writes into the row just added; each later entry adds its
                        ' own row repeating the date, type and number. A voucher with three
                        ' entries gives three rows, and a voucher with none keeps one row with
                        ' empty name and amount cells.
                        Dim ledEntries As XmlNodeList = ledName.SelectNodes("LEDGERENTRIES.LIST")
                        Dim Resp As Integer
                        Resp = 0

                        For Each ledEntry As XmlNode In ledEntries
                            If Resp = 0 Then
                                Dim xLedgername, xledAmount As String
                                xLedgername = ""
                                xledAmount = ""
                                Try
                                    xLedgername = ledEntry.SelectSingleNode("LEDGERNAME").InnerText
                                    xledAmount = ledEntry.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try
                                ' When LEDGERNAME or AMOUNT is missing, the Catch above leaves the
                                ' value as "". An empty amount has no minus sign, so column 5
                                ' receives an empty string.
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = xLedgername
                                ' The sign decides the column: "-250.00" goes to column 4 as
                                ' "250.00", and "250.00" goes to column 5 unchanged. When the text
                                ' contains "=", only the part between the first and second "=" is
                                ' kept, with the rupee sign and its spacing removed. Because
                                ' Contains searches the whole string, a minus sign anywhere in the
                                ' text sends the amount to column 4.
                                If xledAmount.Contains("-") Then
                                    If xledAmount.Contains("=") Then
                                        Dim parts As String() = xledAmount.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = parts(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = xledAmount.Replace("-", "")
                                    End If
                                Else
                                    If xledAmount.Contains("=") Then
                                        Dim parts As String() = xledAmount.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = parts(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = xledAmount
                                    End If
                                End If
                            Else
                                ' This branch handles every entry after the first and needs its
                                ' own new row; it repeats the steps used for the voucher's first
                                ' row, including the ColumnCount guard.
                                Try
                                    DGV_DisplayExt.Refresh()
                                    DGV_DisplayExt.ColumnCount = 6
                                Catch ex As Exception

                                End Try
                                DGV_DisplayExt.Rows.Add()
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = dtmNEW2
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = xVchType
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = xVchNo

                                Dim xLedgername, xledAmount As String
                                xLedgername = ""
                                xledAmount = ""
                                Try
                                    xLedgername = ledEntry.SelectSingleNode("LEDGERNAME").InnerText
                                    xledAmount = ledEntry.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = xLedgername
                                If xledAmount.Contains("-") Then
                                    If xledAmount.Contains("=") Then
                                        Dim parts As String() = xledAmount.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = parts(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = xledAmount.Replace("-", "")
                                    End If
                                Else
                                    If xledAmount.Contains("=") Then
                                        Dim parts As String() = xledAmount.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = parts(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = xledAmount
                                    End If
                                End If
                            End If
                            ' Resp is not reset between the three entry lists. An entry in
                            ' ALLLEDGERENTRIES.LIST therefore fills the first row only when
                            ' LEDGERENTRIES.LIST had no entries for this voucher.
                            Resp += 1
                        Next

                        ' This list is wrapped in its own Try, so an error stops only the
                        ' remaining entries of this list for this voucher; the inventory list and
                        ' later vouchers are still read.
                        Try
                            ' The same row and column rules as the LEDGERENTRIES.LIST loop apply
                            ' here, and the shared Resp decides whether the first entry reuses the
                            ' voucher's row.
                            Dim xLedEntries As XmlNodeList = ledName.SelectNodes("ALLLEDGERENTRIES.LIST")
                            For Each xPayments As Xml.XmlNode In xLedEntries
                                If Resp = 0 Then
                                    Dim xLedgername, xledAmount As String
                                    xLedgername = ""
                                    xledAmount = ""
                                    Try
                                        xLedgername = xPayments.SelectSingleNode("LEDGERNAME").InnerText
                                        xledAmount = xPayments.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = xLedgername
                                    If xledAmount.Contains("-") Then
                                        If xledAmount.Contains("=") Then
                                            Dim parts As String() = xledAmount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = parts(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = xledAmount.Replace("-", "")
                                        End If
                                    Else
                                        If xledAmount.Contains("=") Then
                                            Dim parts As String() = xledAmount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = parts(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = xledAmount
                                        End If
                                    End If
                                Else
                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 6
                                    Catch ex As Exception

                                    End Try
                                    DGV_DisplayExt.Rows.Add()
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = dtmNEW2
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = xVchType
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = xVchNo

                                    Dim xLedgername, xledAmount As String
                                    xLedgername = ""
                                    xledAmount = ""
                                    Try
                                        xLedgername = xPayments.SelectSingleNode("LEDGERNAME").InnerText
                                        xledAmount = xPayments.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = xLedgername
                                    If xledAmount.Contains("-") Then
                                        If xledAmount.Contains("=") Then
                                            Dim parts As String() = xledAmount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = parts(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = xledAmount.Replace("-", "")
                                        End If
                                    Else
                                        If xledAmount.Contains("=") Then
                                            Dim parts As String() = xledAmount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = parts(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = xledAmount
                                        End If
                                    End If
                                End If
                                Resp += 1
                            Next
                        Catch ex As Exception

                        End Try

                        Try
                            ' The path reaches into each inventory entry, so the accounting
                            ' allocations of every item line are listed as separate rows with the
                            ' same date, type and number.
                            Dim xinvleddys As XmlNodeList = ledName.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                            For Each xinvEntry As XmlNode In xinvleddys
                                ' This reuses the voucher's first row only when neither entry list
                                ' above had any entries, for example in a voucher whose ledgers
                                ' appear only through inventory allocations.
                                If Resp = 0 Then
                                    Dim xLedgername, xledAmount As String
                                    xLedgername = ""
                                    xledAmount = ""
                                    Try
                                        xLedgername = xinvEntry.SelectSingleNode("LEDGERNAME").InnerText
                                        xledAmount = xinvEntry.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = xLedgername
                                    If xledAmount.Contains("-") Then
                                        If xledAmount.Contains("=") Then
                                            Dim parts As String() = xledAmount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = parts(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = xledAmount.Replace("-", "")
                                        End If
                                    Else
                                        If xledAmount.Contains("=") Then
                                            Dim parts As String() = xledAmount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = parts(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = xledAmount
                                        End If
                                    End If
                                Else
                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 6
                                    Catch ex As Exception

                                    End Try
                                    DGV_DisplayExt.Rows.Add()
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = dtmNEW2
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = xVchType
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = xVchNo

                                    Dim xLedgername, xledAmount As String
                                    xLedgername = ""
                                    xledAmount = ""
                                    Try
                                        xLedgername = xinvEntry.SelectSingleNode("LEDGERNAME").InnerText
                                        xledAmount = xinvEntry.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = xLedgername
                                    If xledAmount.Contains("-") Then
                                        If xledAmount.Contains("=") Then
                                            Dim parts As String() = xledAmount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = parts(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = xledAmount.Replace("-", "")
                                        End If
                                    Else
                                        If xledAmount.Contains("=") Then
                                            Dim parts As String() = xledAmount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = parts(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = xledAmount
                                        End If
                                    End If
                                End If
                                ' After all three lists Resp holds the number of entries found,
                                ' which equals the number of rows this voucher added when at least
                                ' one entry exists.
                                Resp += 1
                            Next
                        Catch ex As Exception

                        End Try
                    Next
                Catch ex As Exception
                    ' Rows already added for this ledger stay in the grid. After the message, the
                    ' outer loop continues with the next checked ledger.
                    MessageBox.Show("Error in reading " & Ledger & " Transactions: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Try
            Next

            Try
                ' This pass runs once over all rows from all ledgers and leaves only digits and
                ' dots in both amount columns, so Excel can read the pasted text as numbers. For
                ' example "1,234.50 Dr" becomes "1234.50". A cell that is Nothing, such as in a
                ' row with no amount, is skipped.
                For i As Integer = 0 To DGV_DisplayExt.Rows.Count - 1
                    If DGV_DisplayExt.Rows(i).Cells(4).Value IsNot Nothing Then
                        ' Column 4 already had its minus signs removed when it was filled; this
                        ' makes sure of it before filtering.
                        DGV_DisplayExt.Rows(i).Cells(4).Value = DGV_DisplayExt.Rows(i).Cells(4).Value.ToString.Replace("-", "")
                        Dim Opbalstring As String = DGV_DisplayExt.Rows(i).Cells(4).Value
                        ' In Visual Basic "<> Nothing" is also False for an empty string, so an
                        ' empty cell skips the character loop and is written back unchanged.
                        If Opbalstring <> Nothing Then
                            ' For Each walks the text as it was when the loop began, while Replace
                            ' removes every copy of an unwanted character at once. A letter that
                            ' occurs twice is therefore removed entirely at its first occurrence,
                            ' and its later occurrence finds nothing left to replace.
                            For Each c As Char In Opbalstring
                                Select Case c
                                    Case "."c, "0"c To "9"c
                                    Case Else
                                        Opbalstring = Opbalstring.Replace(c, String.Empty)
                                End Select
                            Next
                        End If
                        DGV_DisplayExt.Rows(i).Cells(4).Value = Opbalstring
                    End If
                    If DGV_DisplayExt.Rows(i).Cells(5).Value IsNot Nothing Then
                        Dim Obalstring As String = DGV_DisplayExt.Rows(i).Cells(5).Value
                        If Obalstring <> Nothing Then
                            For Each c As Char In Obalstring
                                Select Case c
                                    Case "."c, "0"c To "9"c
                                    Case Else
                                        Obalstring = Obalstring.Replace(c, String.Empty)
                                End Select
                            Next
                        End If
                        DGV_DisplayExt.Rows(i).Cells(5).Value = Obalstring
                    End If
                Next
            Catch ex As Exception

            End Try
            ' Both amount columns are right-aligned in the grid, whose contents are copied to the
            ' sheet below.
            DGV_DisplayExt.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_DisplayExt.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            ' GFName is used both in the no-records message and as the base name passed to
            ' ListOfSheetNames.
            GFName = "SalesReg_Extract"

            ' When no rows were added for any ledger, the method stops before a worksheet is
            ' created, so the workbook is left unchanged.
            If DGV_DisplayExt.RowCount = 0 Then
                EndProgressBar()
                MessageBox.Show(GFName & ": No Records meet the Criteria. Please verify whether Ledgernames contains extra spaces & If there remove from ledgernames in tally.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End If

            ' The new sheet is added after the active sheet and becomes the active sheet. Every
            ' later step works on ActiveSheet, so this sheet must stay active until the method
            ' ends.
            Dim objWorkSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(Type.Missing, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name), Type.Missing, Type.Missing)
            Dim SheetName As String = GFName
            Try
                ' If ListOfSheetNames or the rename throws, the error is ignored and the sheet
                ' keeps the default name Excel gave it.
                SheetFileName = ListOfSheetNames(SheetName)
                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
            Catch
            End Try
            Try
                Delimiters()
            Catch ex As Exception
            End Try
            ' Row 1 gets the grid's column headers, one per column from A onward.
            For iCol As Integer = 0 To DGV_DisplayExt.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, iCol + 1) = DGV_DisplayExt.Columns(iCol).HeaderText.ToString
            Next
            Dim xlSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            With xlSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True

                ' The grid is copied without headers and pasted starting at A3, so row 2 stays
                ' empty between the headers and the data. Setting the clipboard text replaces
                ' whatever the user had copied before.
                DGV_DisplayExt.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_DisplayExt.SelectAll()
                Dim s = TryCast(DGV_DisplayExt.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(s, TextDataFormat.UnicodeText)
                Globals.ThisAddIn.Application.ActiveSheet.Range("A3").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Paste()
            End With
            ' releaseObject1 is given the sheet reference held in xlSheet; later steps reach the
            ' sheet again through ActiveSheet.
            releaseObject1(xlSheet)

            ' Colour index 33 refers to an entry in the workbook's colour palette and marks this
            ' sheet's tab.
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

            ' The whole used range is aligned top and left first; row 1 is centred and bolded
            ' afterwards, and the amount columns are right-aligned further down, so later settings
            ' override these.
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = xlHAlignLeft
            ' Selecting row 2 before setting FreezePanes keeps row 1 visible while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

            ' After autofit, any column wider than 80 is set to 80 and gets wrapped text, so long
            ' narrations or ledger names grow in height instead of width. Each column is selected
            ' in turn because the width is read and set through Selection.
            For i As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1 Step 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select
            Next

            ' The column of A2 is column A, and Cells(1, 4), (1, 5) and (1, 6) are columns D, E
            ' and F. So the date, voucher number and both amount columns end right-aligned. An
            ' error ignores only the remaining steps of this block.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 1).select
            Catch ex As Exception

            End Try

            Try
                ' The built-in "Comma" style gives both amount columns thousands separators and
                ' two decimals, which applies only once the pasted values are numbers.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.Range("A1").Select
                ' The date format is applied to column N only, which is outside columns A to F
                ' that the grid fills.
                Globals.ThisAddIn.Application.Columns("N:N").Select
                Globals.ThisAddIn.Application.Selection.NumberFormat = "m/d/yyyy"
                Globals.ThisAddIn.Application.Range("A1").Select
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            EndProgressBar()
            Try
                ' The fallback file read during parsing is removed after all ledgers are done; a
                ' failure to delete it is ignored.
                If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try

            ' FreezeHeaderRow is called without a Try, so an exception from it goes to the Catch
            ' below, which restores screen updating and alerts.
            FreezeHeaderRow()
            Try
                HormoniseColName()
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

        Catch ex As Exception
            ' After this handler, execution carries on below with the clean-up, sorting and filter
            ' steps on whatever sheet is active.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try

        Try
            ' EmpRow and the later steps run on both the normal path and the error path, but never
            ' after an Exit Sub above.
            EmpRow()
        Catch ex As Exception
        End Try

        EndProgressBar()
        Try
            ' Alerts are turned off so deleting "Sheet1" shows no confirmation prompt. The sheet is
            ' deleted only when it holds no values. If no such sheet exists, the error is ignored.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.Sheets("Sheet1").Cells) = 0 Then
                Globals.ThisAddIn.Application.Sheets("Sheet1").Delete
            End If
        Catch ex As Exception
        End Try

        ' These two calls have no Try, so an exception from either leaves this method and the sort
        ' and filter steps are skipped.
        Del_EmpCol()
        Delete_EmpCol()

        ' The sheet name is captured once so the sort object is taken from the same worksheet that
        ' is active. totrows comes from the used range after the clean-up steps above, so the sort
        ' covers the rows left at that point.
        Dim data As String = Globals.ThisAddIn.Application.ActiveSheet.Name
        Dim totrows As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1:F" & totrows & "").Select
            ' Clearing first removes sort keys from any earlier sort on this sheet. The keys then
            ' sort by column A, C and D ascending, then E and F descending; with Header set to
            ' xlYes, row 1 stays on top.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(data & "").Sort.SortFields.Clear
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(data & "").Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("A2:A" & totrows & ""), SortOn:=xlSortOnValues, Order:=xlAscending, DataOption:=xlSortNormal)

            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(data & "").Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("C2:C" & totrows & ""), SortOn:=xlSortOnValues, Order:=xlAscending, DataOption:=xlSortNormal)

            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(data & "").Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("D2:D" & totrows & ""), SortOn:=xlSortOnValues, Order:=xlAscending, DataOption:=xlSortNormal)

            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(data & "").Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("E2:E" & totrows & ""), SortOn:=xlSortOnValues, Order:=xlDescending, DataOption:=xlSortNormal)

            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(data & "").Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("F2:F" & totrows & ""), SortOn:=xlSortOnValues, Order:=xlDescending, DataOption:=xlSortNormal)

            With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(data & "").Sort
                .SetRange(Globals.ThisAddIn.Application.ActiveSheet.Range("A1:F" & totrows & ""))
                .Header = xlYes
                .MatchCase = False
                .Orientation = xlTopToBottom
                ' Pinyin is the default sort method for text; MatchCase False makes voucher types
                ' and numbers compare without regard to case.
                .SortMethod = xlPinYin
                .Apply
            End With
        Catch ex As Exception
            ' If the worksheet sort throws and the sheet has an AutoFilter, the same keys are
            ' applied through the sheet's AutoFilter sort object.
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1:F" & totrows & "").Select
            ' With no AutoFilter on the sheet this fallback has no sort object to use, so the sort
            ' is left unapplied and the method goes on to set the filter.
            If Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(data & "").AutoFilter Is Nothing Then Exit Try
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(data & "").AutoFilter.Sort.SortFields.Clear
            ' The keys, order and header setting match the worksheet sort above, so either path
            ' gives the same row order.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(data & "").AutoFilter.Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("A2:A" & totrows & ""), SortOn:=xlSortOnValues, Order:=xlAscending, DataOption:=xlSortNormal)

            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(data & "").AutoFilter.Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("C2:C" & totrows & ""), SortOn:=xlSortOnValues, Order:=xlAscending, DataOption:=xlSortNormal)

            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(data & "").AutoFilter.Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("D2:D" & totrows & ""), SortOn:=xlSortOnValues, Order:=xlAscending, DataOption:=xlSortNormal)

            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(data & "").AutoFilter.Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("E2:E" & totrows & ""), SortOn:=xlSortOnValues, Order:=xlDescending, DataOption:=xlSortNormal)

            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(data & "").AutoFilter.Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("F2:F" & totrows & ""), SortOn:=xlSortOnValues, Order:=xlDescending, DataOption:=xlSortNormal)

            With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(data & "").AutoFilter.Sort
                .SetRange(Globals.ThisAddIn.Application.ActiveSheet.Range("A1:F" & totrows & ""))
                .Header = xlYes
                .MatchCase = False
                .Orientation = xlTopToBottom
                .SortMethod = xlPinYin
                .Apply
            End With
        End Try
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            ' Calling AutoFilter with no arguments toggles the filter arrows on the region around
            ' A1, so they are turned on when the sheet has none.
            Globals.ThisAddIn.Application.Selection.AutoFilter
        Catch ex As Exception

        End Try
        ' The header row is centred and bolded again as the last step, after sorting, clean-up and
        ' filtering, so row 1 ends with this formatting.
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = xlVAlignCenter
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = xlHAlignCenter
        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
    End Sub
End Class
