' For each ledger in a list of party ledgers, this code builds an XML export request for that
' ledger's vouchers in the chosen date range and sends it through GlobalVariable1. It then repairs
' and parses the reply and adds one row per ledger entry to DGV_DisplayExt. After every ledger is
' read, the grid is copied through the clipboard into a new Excel worksheet and formatted there.
' SundryDebtorsWithJournal reads Ary_SundryDebtorsLedgers and SundryCreditorsWithJournal reads
' Ary_SundryCreditorsLedgers; otherwise their steps match, so any change to name escaping, reply
' repair or amount routing must be made in both. Both methods share the class-level Ledger and
' SheetFileName fields and the same grid, which each one clears at its start.
Imports System.Data.SqlClient
Imports System.Xml
Imports System.Text.RegularExpressions
Imports System.Reflection
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_LedgerScrutiny_3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the whole Sundry Debtors report: it requests, parses and fills the grid for every
    ''' ledger, cuts the two amount columns down to plain numbers, then writes one new worksheet. A
    ''' ledger whose reply cannot be parsed adds no rows and the run goes on. Only a failure while
    ''' building or sending a request stops the run.
    ''' </summary>
    Private Sub SundryDebtorsWithJournal()
        ' Hides repainting and prompts while many cells and sheets are written. With alerts off,
        ' sheet operations run without confirmation dialogs.
        Globals.ThisAddIn.Application.ScreenUpdating = False 'Turn ScreenUpdating off
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' Rows.Clear throws on a data-bound grid, so the binding is removed first.
        DGV_DisplayExt.DataSource = Nothing
        DGV_DisplayExt.Rows.Clear()

        ' This Try reaches down to the sheet's final cell selection. Its Catch only switches
        ' screen updating and alerts back on, and EmpRow and the AutoFilter step still run after
        ' it.
        Try
        ' Started once for the whole run. EndProgressBar is called after each ledger's request,
        ' again for an empty reply, and once more near the end.
        GlobalVariable1.StartProgressBar1()
        ' Declared outside the loop and set to vbNullString again before each request, so a reply
        ' from an earlier ledger is never parsed under a later ledger's name.
        Dim Str_Response As String = Nothing
        GlobalVariable1.RequestXML = Nothing
        ' Ledger is a class-level field; its escaped value is also used in the progress text
        ' below.
        For Each item As Object In Ary_SundryDebtorsLedgers
            ' Items are Objects, and only their ToString text is used. Ledger is overwritten on
            ' every pass and escaped in place, so after the loop it holds the last ledger's
            ' escaped name.
            Ledger = item.ToString()
            ' The name goes inside XML element text, so '&' must become an entity or the request
            ' is not well formed. Quotes are dropped because the name is wrapped in quotes inside
            ' CHILDOF. The accented letters are sent as numeric character references, which keeps
            ' those characters out of the request's encoding. Each branch handles one character.
            If Ledger.Contains("&") Then
                Try
                    ' This must run before any accented-letter branch. Those branches insert
                    ' references that begin with '&', and escaping afterwards would turn "&#194;"
                    ' into "&amp;#194;".
                    Ledger = Ledger.Replace("&", "&amp;")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("""") Then
                Try
                    ' Example: a ledger named Alpha "B" Co is requested as Alpha B Co.
                    Ledger = Ledger.Replace("""", "")
                Catch ex As Exception

                End Try

            End If
            If Ledger.Contains("Â") Then
                Try
                    ' Replace rewrites every occurrence, so a name with two Â gets two references.
                    ' The Contains test only avoids a call that would change nothing.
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
                    ' Contains and Replace with string arguments compare ordinally and are
                    ' case-sensitive, so each lowercase letter needs its own branch, separate from
                    ' its capital.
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
                ' Only this last test has an Else, and it leaves the name unchanged. None of the
                ' earlier tests has an Else.
                Ledger = Ledger
            End If

            ' Covers building the request, sending it and repairing the reply. Its Catch reports
            ' the error and leaves the method.
            Try

            ' Dates are sent as day/month/year with no zero padding, wrapped in double quotes; for
            ' example, 5 April 2024 becomes "5/4/2024". Only Day, Month and Year are read, so the
            ' pickers' time of day has no effect. Literals are joined with + and the numeric date
            ' parts with &, which always concatenates. With an Integer operand, + can attempt
            ' numeric addition instead.
            GlobalVariable1.RequestXML = "<ENVELOPE>" + _
                         "<HEADER>" + _
                          "<VERSION>1</VERSION>" + _
                          "<TALLYREQUEST>Export</TALLYREQUEST>" + _
                          "<TYPE>Collection</TYPE>" + _
                          "<ID>Vouchers of Party</ID>" + _
                         "</HEADER>" + _
                         "<BODY>" + _
                          "<DESC>" + _
                           "<STATICVARIABLES>" + _
                            "<EXPLODEFLAG>Yes</EXPLODEFLAG>" + _
                            "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" + _
                            "<SVFROMDATE TYPE=""Date"">""" & _
                            Dtp_StartDate_Ext.Value.Day & "/" & Dtp_StartDate_Ext.Value.Month & "/" & Dtp_StartDate_Ext.Value.Year & """</SVFROMDATE>" + _
                            "<SVTODATE TYPE=""Date"">""" & Dtp_EndDate_Ext.Value.Day & "/" & Dtp_EndDate_Ext.Value.Month & "/" & Dtp_EndDate_Ext.Value.Year & """</SVTODATE>" + _
                           "</STATICVARIABLES>" + _
                           "<TDL>" + _
                            "<TDLMESSAGE>" + _
                             "<COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No"">" + _
                              "<TYPE>VOUCHERS:LEDGER</TYPE>" + _
                              "<CHILDOF>""" & Ledger & """</CHILDOF>" + _
                              "<FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH>" + _
                             "</COLLECTION>" + _
                            "</TDLMESSAGE>" + _
                           "</TDL>" + _
                          "</DESC>" + _
                         "</BODY>" + _
                  "</ENVELOPE>"

            Str_Response = vbNullString
            ' Response_TallyRequest takes no arguments. The request is set in
            ' GlobalVariable1.RequestXML just above and is not passed any other way here, so that
            ' assignment must come first.
            Str_Response = GlobalVariable1.Response_TallyRequest()


                ' Every '?' and U+FFFD in the whole response becomes the one accented character
                ' found in the escaped name, not only those inside the ledger name. Other accented
                ' text and genuine question marks in narrations are rewritten too. This chain keys
                ' off the same references as the one above, so any character added to one list
                ' must be added to the other.
                Try
                    ' Only the first matching test in this ElseIf chain runs, and the tests follow
                    ' the escaping order, capitals before small letters. Example: a name holding Ê
                    ' and ô carries &#202; and &#244;, so every '?' becomes Ê and none becomes ô.
                    If Ledger.Contains("&#194;") Then
                        Try
                            Str_Response = Str_Response.Replace("?", "Â")
                        Catch ex As Exception

                        End Try
                        Try
                            ' U+FFFD is the replacement character a text decoder inserts for bytes
                            ' it cannot map. It is rewritten after '?' and to the same letter.
                            Str_Response = Str_Response.Replace("�", "Â")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#264;") Then
                        Try
                            Str_Response = Str_Response.Replace("?", "Ĉ")
                        Catch ex As Exception

                        End Try
                        Try
                            Str_Response = Str_Response.Replace("�", "Ĉ")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#202;") Then
                        Try
                            Str_Response = Str_Response.Replace("?", "Ê")
                        Catch ex As Exception

                        End Try
                        Try
                            Str_Response = Str_Response.Replace("�", "Ê")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#284;") Then
                        Try
                            Str_Response = Str_Response.Replace("?", "Ĝ")
                        Catch ex As Exception

                        End Try
                        Try
                            Str_Response = Str_Response.Replace("�", "Ĝ")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#292;") Then
                        Try
                            Str_Response = Str_Response.Replace("?", "Ĥ")
                        Catch ex As Exception

                        End Try
                        Try
                            Str_Response = Str_Response.Replace("�", "Ĥ")
                        Catch ex As Exception

                        End Try

                    ElseIf Ledger.Contains("&#206;") Then
                        Try
                            Str_Response = Str_Response.Replace("?", "Î")
                        Catch ex As Exception

                        End Try
                        Try
                            Str_Response = Str_Response.Replace("�", "Î")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#308;") Then
                        Try
                            Str_Response = Str_Response.Replace("?", "Ĵ")
                        Catch ex As Exception

                        End Try
                        Try
                            Str_Response = Str_Response.Replace("�", "Ĵ")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#212;") Then
                        Try
                            Str_Response = Str_Response.Replace("?", "Ô")
                        Catch ex As Exception

                        End Try
                        Try
                            Str_Response = Str_Response.Replace("�", "Ô")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#348;") Then
                        Try
                            Str_Response = Str_Response.Replace("?", "Ŝ")
                        Catch ex As Exception

                        End Try
                        Try
                            Str_Response = Str_Response.Replace("�", "Ŝ")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#219;") Then
                        Try
                            Str_Response = Str_Response.Replace("?", "Û")
                        Catch ex As Exception

                        End Try
                        Try
                            Str_Response = Str_Response.Replace("�", "Û")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#372;") Then
                        Try
                            Str_Response = Str_Response.Replace("?", "Ŵ")
                        Catch ex As Exception

                        End Try
                        Try
                            Str_Response = Str_Response.Replace("�", "Ŵ")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#374;") Then
                        Try
                            Str_Response = Str_Response.Replace("?", "Ŷ")
                        Catch ex As Exception

                        End Try
                        Try
                            Str_Response = Str_Response.Replace("�", "Ŷ")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#7824;") Then
                        Try
                            Str_Response = Str_Response.Replace("?", "Ẑ")
                        Catch ex As Exception

                        End Try
                        Try
                            Str_Response = Str_Response.Replace("�", "Ẑ")
                        Catch ex As Exception

                        End Try

                    ElseIf Ledger.Contains("&#226;") Then
                        Try
                            Str_Response = Str_Response.Replace("?", "â")
                        Catch ex As Exception

                        End Try
                        Try
                            Str_Response = Str_Response.Replace("�", "â")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#265;") Then
                        Try
                            Str_Response = Str_Response.Replace("?", "ĉ")
                        Catch ex As Exception

                        End Try
                        Try
                            Str_Response = Str_Response.Replace("�", "ĉ")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#234;") Then
                        Try
                            Str_Response = Str_Response.Replace("?", "ê")
                        Catch ex As Exception

                        End Try
                        Try
                            Str_Response = Str_Response.Replace("�", "ê")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#285;") Then
                        Try
                            Str_Response = Str_Response.Replace("?", "ĝ")
                        Catch ex As Exception

                        End Try
                        Try
                            Str_Response = Str_Response.Replace("�", "ĝ")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#293;") Then
                        Try
                            Str_Response = Str_Response.Replace("?", "ĥ")
                        Catch ex As Exception

                        End Try
                        Try
                            Str_Response = Str_Response.Replace("�", "ĥ")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#238;") Then
                        Try
                            Str_Response = Str_Response.Replace("?", "î")
                        Catch ex As Exception

                        End Try
                        Try
                            Str_Response = Str_Response.Replace("�", "î")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#309;") Then
                        Try
                            Str_Response = Str_Response.Replace("?", "ĵ")
                        Catch ex As Exception

                        End Try
                        Try
                            Str_Response = Str_Response.Replace("�", "ĵ")
                        Catch ex As Exception

                        End Try

                    ElseIf Ledger.Contains("&#244;") Then
                        Try
                            Str_Response = Str_Response.Replace("?", "ô")
                        Catch ex As Exception

                        End Try
                        Try
                            Str_Response = Str_Response.Replace("�", "ô")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#349;") Then
                        Try
                            Str_Response = Str_Response.Replace("?", "ŝ")
                        Catch ex As Exception

                        End Try
                        Try
                            Str_Response = Str_Response.Replace("�", "ŝ")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#251;") Then
                        Try
                            Str_Response = Str_Response.Replace("?", "û")
                        Catch ex As Exception

                        End Try
                        Try
                            Str_Response = Str_Response.Replace("�", "û")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#373;") Then
                        Try
                            Str_Response = Str_Response.Replace("?", "ŵ")
                        Catch ex As Exception

                        End Try
                        Try
                            Str_Response = Str_Response.Replace("�", "ŵ")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#375;") Then
                        Try
                            Str_Response = Str_Response.Replace("?", "ŷ")
                        Catch ex As Exception

                        End Try
                        Try
                            Str_Response = Str_Response.Replace("�", "ŷ")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#7825;") Then
                        Try
                            Str_Response = Str_Response.Replace("?", "ẑ")
                        Catch ex As Exception

                        End Try
                        Try
                            Str_Response = Str_Response.Replace("�", "ẑ")
                        Catch ex As Exception

                        End Try
                    Else

                        ' With no listed character in the name, every '?' in the response is
                        ' removed, including ones the user typed in narrations or references.
                        Str_Response = Str_Response.Replace("?", "")
                    End If
                Catch ex As Exception

                End Try
                Try
                    ' HttpReplace runs here inside the Try and again just after it, so on success
                    ' it is called twice per ledger. Errors from either call are ignored.
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try
            Catch exp As Exception
                ' A failure building or sending the request ends the whole run, and no sheet is
                ' written for any ledger.
                GlobalVariable1.EndProgressBar()
                ' Rows already added for earlier ledgers stay in DGV_DisplayExt until the next run
                ' clears the grid at the start of the method.
                MessageBox.Show("Error in Tally Connection: " + exp.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try
            GlobalVariable1.EndProgressBar()
            ' Shows the escaped name, so a ledger named A & B appears as "Extracting A &amp; B
            ' Transactions...Please wait...".
            PRISAREX_PF.processThread.Show("Extracting " + Ledger + " Transactions...Please wait...")
            ' An empty response skips only this ledger, and the next ledger is requested.
            If Str_Response = vbNullString Then
                ' Reached for both a Nothing and an empty reply, because VB's = on strings treats
                ' the two alike.
                GlobalVariable1.EndProgressBar()
                Continue For
            End If
            Try
                Dim inputString As String = Str_Response
                ' Strips encoded CR, LF and CRLF plus &quot; before parsing, so narrations lose
                ' line breaks and quote marks. CRLF is listed first so the pair goes as one match.
                Dim inputRegex As New System.Text.RegularExpressions.Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                ' Example: "Line one&#13;&#10;Line two" becomes "Line oneLine two", because the
                ' breaks are removed, not turned into spaces. The pattern works on the raw reply
                ' text, so it affects every element and attribute, not only narrations.
                Dim outputString As String = inputRegex.Replace(inputString, "")
                Str_Response = outputString
            Catch ex As Exception

            End Try

            Try
                ' U+0005 is not allowed in XML 1.0, so the Load below would reject a response that
                ' contains it.
                Str_Response = Str_Response.Replace(Chr(5), " ")
            Catch ex As Exception

            End Try
            Try
                ' A fresh document for each ledger, so nodes from one reply never mix with those
                ' of the next.
                Dim Str_xDoc As New XmlDocument()
                Try

                    ' If the string will not parse, the fallback loads the file at this path,
                    ' which GetNewXMLFile is expected to leave there. That file is deleted only
                    ' near the end of the method.
                    Str_xDoc.Load(New System.IO.StringReader(Str_Response))
                Catch ex As Exception
                    GetNewXMLFile(Str_Response)
                    ' If this load also fails, the exception reaches the Catch at the end of this
                    ' ledger's block. The ledger then adds no rows and no message is shown.
                    Str_xDoc.Load(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End Try

                Dim Str_xNodeList As XmlNodeList
                ' The absolute path means vouchers outside ENVELOPE/BODY/DATA/COLLECTION are
                ' ignored. An empty list adds no rows for this ledger.
                Str_xNodeList = Str_xDoc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")

                ' Every voucher adds at least one row, even one with no entries in any of the
                ' three lists. Such a row has a date, type and number but empty name and amount
                ' cells.
                For Each Str_xNode As XmlNode In Str_xNodeList
                    ' Starts as "", so a voucher without DATE skips the date conversion below.
                    ' dateString stays Nothing and the date cell stays empty.
                    Dim V_Convert_Dt As String = ""
                    Dim V_Type As String = ""
                    Dim V_NO As String = ""
                    Dim dateString As String = Nothing

                    ' A missing node throws on InnerText and the rest of this block is skipped. A
                    ' voucher without DATE therefore also gets an empty type and number.
                    Try
                        V_Convert_Dt = Str_xNode.SelectSingleNode("DATE").InnerText
                        V_Type = Str_xNode.SelectSingleNode("VOUCHERTYPENAME").InnerText
                        V_NO = Str_xNode.SelectSingleNode("VOUCHERNUMBER").InnerText
                    Catch ex As Exception

                    End Try

                    Try
                        If V_Convert_Dt IsNot Nothing AndAlso Not V_Convert_Dt = "" Then
                            ' DATE is read as yyyyMMdd. Example: "20240401" gives day "01", month
                            ' "04" and year "2024". The CDate result is overwritten at once, and
                            ' the Catch builds the same text, so a parse failure does not change
                            ' the output. A DATE shorter than 8 characters throws again inside the
                            ' Catch. That abandons the rest of this ledger's vouchers through the
                            ' outer Catch.
                            dateString = CDate(V_Convert_Dt.Substring(6, 2) & "/" & V_Convert_Dt.Substring(4, 2) & "/" & V_Convert_Dt.Substring(0, 4))
                            ' The stored text is the day, a space, whatever getMonthName returns
                            ' for the two-digit month, a space and the year. So "20240401" yields
                            ' "01 " & getMonthName("04") & " 2024".
                            dateString = V_Convert_Dt.Substring(6, 2) & " " & getMonthName(V_Convert_Dt.Substring(4, 2)) & " " & V_Convert_Dt.Substring(0, 4)
                        End If

                    Catch exx As Exception
                        ' Used when CDate rejects the rearranged text, for example "15/04/2024"
                        ' under a culture that reads the month first. It builds the same string as
                        ' the line it replaces.
                        dateString = V_Convert_Dt.Substring(6, 2) & " " & getMonthName(V_Convert_Dt.Substring(4, 2)) & " " & V_Convert_Dt.Substring(0, 4)
                    End Try
                    Try
                        ' Makes sure cells 0 to 5 exist before they are indexed. Setting
                        ' ColumnCount on a bound grid throws, which the Catch swallows.
                        DGV_DisplayExt.Refresh() : DGV_DisplayExt.ColumnCount = 6
                    Catch ex As Exception

                    End Try
                    ' Later writes find this row as RowCount - 1, so nothing may add a row between
                    ' this Add and the writes that follow.
                    DGV_DisplayExt.Rows.Add()
                    ' Column layout: 0 date, 1 ledger name, 2 voucher type, 3 voucher number, 4
                    ' amount that carried a minus, 5 amount without one.
                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = dateString
                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = V_Type
                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = V_NO

                    ' A voucher's ledger lines can come from three places: LEDGERENTRIES.LIST,
                    ' ALLLEDGERENTRIES.LIST, or the accounting allocations under inventory
                    ' entries. All three are read in that order.
                    Dim nodes As XmlNodeList = Str_xNode.SelectNodes("LEDGERENTRIES.LIST")
                    Dim counter As Integer = 0
                    ' counter is shared by all three entry lists of a voucher and is never reset
                    ' between them. Only the very first entry found, in whichever list, fills the
                    ' row already added for the voucher. Every later entry adds its own row
                    ' repeating date, type and number. Example: two LEDGERENTRIES and one
                    ' ALLLEDGERENTRIES entry give three rows.
                    For Each node As XmlNode In nodes
                        If counter = 0 Then
                            Dim V_LedgerName As String = ""
                            Dim Vch_Amount As String = ""
                            ' If LEDGERNAME is missing, AMOUNT is not read either. The empty
                            ' amount then lands in column 5 as "".
                            Try
                                V_LedgerName = node.SelectSingleNode("LEDGERNAME").InnerText
                                Vch_Amount = node.SelectSingleNode("AMOUNT").InnerText

                            Catch ex As Exception

                            End Try
                            ' The name comes from each entry's LEDGERNAME, not from Ledger, so the
                            ' rows of one voucher show each ledger named in its entries.
                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = V_LedgerName
                            ' A minus anywhere in AMOUNT sends the value to column 4, otherwise to
                            ' column 5. When the text holds '=', only the part after the first '='
                            ' is kept. Example: "X = -₹ 250.00" splits to " -₹ 250.00", the
                            ' Replace leaves " 250.00", and the cleanup loop after all ledgers
                            ' turns it into "250.00". Plain "-1000.00" becomes "1000.00" in column
                            ' 4, and "1000.00" goes to column 5 as is.
                            If Vch_Amount.Contains("-") Then
                                If Vch_Amount.Contains("=") Then
                                    ' Split keeps every piece. Str(1) is the text between the
                                    ' first and second '=', so with two '=' signs anything after
                                    ' the second is dropped.
                                    Dim Str() As String = Vch_Amount.Split("=")
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Str(1).Replace("-₹ ", "")
                                Else
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Vch_Amount.Replace("-", "")
                                End If
                            Else
                                If Vch_Amount.Contains("=") Then
                                    Dim Str() As String = Vch_Amount.Split("=")
                                    ' Example: "X = ₹ 500.00" splits to " ₹ 500.00", and the
                                    ' Replace leaves "500.00". Other spacing around ₹ is not
                                    ' matched here, and the cleanup after all ledgers removes what
                                    ' remains.
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Str(1).Replace(" ₹ ", "")
                                Else
                                    ' Plain text keeps any thousands separators here, for example
                                    ' "1,000.00". The cleanup after all ledgers reduces it to
                                    ' "1000.00".
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Vch_Amount
                                End If
                            End If
                        Else
                            Try
                                ' Setting ColumnCount to the count the grid already has adds and
                                ' removes no columns. A grid with more than six columns loses the
                                ' extra ones from the end.
                                DGV_DisplayExt.Refresh() : DGV_DisplayExt.ColumnCount = 6
                            Catch ex As Exception

                            End Try
                            ' For the second and later entries this new row copies dateString,
                            ' V_Type and V_NO from the voucher, and the entry fills only column 1
                            ' and one of columns 4 or 5.
                            DGV_DisplayExt.Rows.Add()
                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = dateString
                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = V_Type
                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = V_NO
                            Dim V_LedgerName As String = ""
                            Dim Vch_Amount As String = ""
                            Try
                                V_LedgerName = node.SelectSingleNode("LEDGERNAME").InnerText
                                Vch_Amount = node.SelectSingleNode("AMOUNT").InnerText

                            Catch ex As Exception

                            End Try
                            ' The amount routing below matches the first-entry branch. The method
                            ' has six copies of it, one per branch of each of the three lists, and
                            ' all must stay identical.
                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = V_LedgerName
                            If Vch_Amount.Contains("-") Then
                                If Vch_Amount.Contains("=") Then
                                    Dim Str() As String = Vch_Amount.Split("=")
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Str(1).Replace("-₹ ", "")
                                Else
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Vch_Amount.Replace("-", "")
                                End If
                            Else
                                If Vch_Amount.Contains("=") Then
                                    Dim Str() As String = Vch_Amount.Split("=")
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Str(1).Replace(" ₹ ", "")
                                Else
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Vch_Amount
                                End If
                            End If
                        End If

                        ' Counts every entry processed in either branch, and the count carries
                        ' into the next two lists.
                        counter = counter + 1
                    Next
                    ' This list and the next each have their own Try, so a failure inside one
                    ' abandons only the rest of that list. The LEDGERENTRIES loop above has no
                    ' such Try, and a failure there ends the current ledger's remaining vouchers.
                    Try
                        Dim node_alllist As XmlNodeList = Str_xNode.SelectNodes("ALLLEDGERENTRIES.LIST")
                        For Each node As XmlNode In node_alllist
                            ' counter is still 0 here only when the voucher had no
                            ' LEDGERENTRIES.LIST, so this entry fills the voucher's row instead of
                            ' adding one.
                            If counter = 0 Then
                                Dim V_LedgerName As String = ""
                                Dim Vch_Amount As String = ""
                                Try
                                    V_LedgerName = node.SelectSingleNode("LEDGERNAME").InnerText
                                    Vch_Amount = node.SelectSingleNode("AMOUNT").InnerText

                                Catch ex As Exception

                                End Try
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = V_LedgerName
                                If Vch_Amount.Contains("-") Then
                                    If Vch_Amount.Contains("=") Then
                                        Dim Str() As String = Vch_Amount.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Str(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Vch_Amount.Replace("-", "")
                                    End If
                                Else
                                    If Vch_Amount.Contains("=") Then
                                        Dim Str() As String = Vch_Amount.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Str(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Vch_Amount
                                    End If
                                End If
                            Else
                                Try
                                    DGV_DisplayExt.Refresh() : DGV_DisplayExt.ColumnCount = 6
                                Catch ex As Exception

                                End Try
                                ' Example: a voucher with no LEDGERENTRIES and three
                                ' ALLLEDGERENTRIES entries fills its first row from the first
                                ' entry and adds two rows here, three rows in all.
                                DGV_DisplayExt.Rows.Add()
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = dateString
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = V_Type
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = V_NO
                                Dim V_LedgerName As String = ""
                                Dim Vch_Amount As String = ""
                                Try
                                    V_LedgerName = node.SelectSingleNode("LEDGERNAME").InnerText
                                    Vch_Amount = node.SelectSingleNode("AMOUNT").InnerText

                                Catch ex As Exception

                                End Try
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = V_LedgerName
                                If Vch_Amount.Contains("-") Then
                                    If Vch_Amount.Contains("=") Then
                                        Dim Str() As String = Vch_Amount.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Str(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Vch_Amount.Replace("-", "")
                                    End If
                                Else
                                    If Vch_Amount.Contains("=") Then
                                        Dim Str() As String = Vch_Amount.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Str(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Vch_Amount
                                    End If
                                End If
                            End If

                            counter = counter + 1
                        Next

                    Catch ex As Exception

                    End Try
                    Try
                        ' Selects every ACCOUNTINGALLOCATIONS.LIST under any
                        ' ALLINVENTORYENTRIES.LIST child, in document order. Example: two
                        ' inventory lines with one allocation each give two nodes.
                        Dim node_alllist As XmlNodeList = Str_xNode.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                        For Each node As XmlNode In node_alllist
                            ' counter is still 0 only when both earlier lists were empty for this
                            ' voucher.
                            If counter = 0 Then
                                Dim V_LedgerName As String = ""
                                Dim Vch_Amount As String = ""
                                Try
                                    V_LedgerName = node.SelectSingleNode("LEDGERNAME").InnerText
                                    Vch_Amount = node.SelectSingleNode("AMOUNT").InnerText

                                Catch ex As Exception

                                End Try
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = V_LedgerName
                                If Vch_Amount.Contains("-") Then
                                    If Vch_Amount.Contains("=") Then
                                        Dim Str() As String = Vch_Amount.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Str(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Vch_Amount.Replace("-", "")
                                    End If
                                Else
                                    If Vch_Amount.Contains("=") Then
                                        Dim Str() As String = Vch_Amount.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Str(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Vch_Amount
                                    End If
                                End If
                            Else
                                Try
                                    DGV_DisplayExt.Refresh() : DGV_DisplayExt.ColumnCount = 6
                                Catch ex As Exception

                                End Try
                                DGV_DisplayExt.Rows.Add()
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = dateString
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = V_Type
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = V_NO
                                Dim V_LedgerName As String = ""
                                Dim Vch_Amount As String = ""
                                Try
                                    V_LedgerName = node.SelectSingleNode("LEDGERNAME").InnerText
                                    Vch_Amount = node.SelectSingleNode("AMOUNT").InnerText

                                Catch ex As Exception

                                End Try
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = V_LedgerName
                                If Vch_Amount.Contains("-") Then
                                    If Vch_Amount.Contains("=") Then
                                        Dim Str() As String = Vch_Amount.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Str(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Vch_Amount.Replace("-", "")
                                    End If
                                Else
                                    If Vch_Amount.Contains("=") Then
                                        Dim Str() As String = Vch_Amount.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Str(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Vch_Amount
                                    End If
                                End If
                            End If

                            counter = counter + 1
                        Next

                    Catch ex As Exception

                    End Try
                Next
            Catch ex As Exception

            End Try
        Next
        Try
            ' Leaves only digits and '.' in the two amount columns, so signs, thousands
            ' separators, spaces and currency marks are dropped. Example: " 1,250.00" becomes
            ' "1250.00". Values stay strings; Excel converts them when they are pasted.
            For i As Integer = 0 To DGV_DisplayExt.Rows.Count - 1
                ' Each entry sets exactly one of columns 4 and 5. A voucher row with no entries
                ' has neither, and both tests below skip it.
                If Not DGV_DisplayExt.Rows(i).Cells(4).Value Is Nothing Then
                    ' Column 4 already lost '-' during parsing; this repeats it for values from
                    ' any path.
                    DGV_DisplayExt.Rows(i).Cells(4).Value = DGV_DisplayExt.Rows(i).Cells(4).Value.ToString().Replace("-", "")
                    Dim inputString As String = DGV_DisplayExt.Rows(i).Cells(4).Value
                    ' Comparing a String with Nothing using = treats Nothing as an empty string,
                    ' so an empty cell skips the filter and is written back unchanged.
                    If Not inputString = Nothing Then
                        ' For Each reads the string as it was before the loop, so replacing
                        ' characters in inputString while iterating does not change which
                        ' characters are visited.
                        For Each c As Char In inputString
                            Select Case c
                                Case "0"c To "9"c, "."c
                                Case Else
                                    ' Replace drops every copy of c at once, so a later visit to
                                    ' the same character finds nothing left to remove. Example: "₹
                                    ' 3,400.50" loses '₹', ' ' and ',' and becomes "3400.50".
                                    inputString = inputString.Replace(c, String.Empty)
                            End Select
                        Next
                    End If
                    DGV_DisplayExt.Rows(i).Cells(4).Value = inputString
                End If
                ' Column 5 has no separate '-' removal step, because the character filter below
                ' drops any '-' it finds.
                If Not DGV_DisplayExt.Rows(i).Cells(5).Value Is Nothing Then
                    Dim inputString As String = DGV_DisplayExt.Rows(i).Cells(5).Value
                    If Not inputString = Nothing Then
                        For Each c As Char In inputString
                            Select Case c
                                Case "0"c To "9"c, "."c
                                Case Else
                                    inputString = inputString.Replace(c, String.Empty)
                            End Select
                        Next
                    End If
                    DGV_DisplayExt.Rows(i).Cells(5).Value = inputString
                End If
            Next
        Catch ex As Exception

        End Try
        ' These alignments apply to the grid only. The worksheet gets its own alignment after the
        ' paste.
        DGV_DisplayExt.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        DGV_DisplayExt.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        ' Set on both the empty and the filled path, before any worksheet is added.
        GlobalVariable1.GFName = "SundryDebtorsLedgers"
        ' With no rows at all, the sheet holds only a message and the method returns before the
        ' column formatting.
        If DGV_DisplayExt.RowCount = 0 Then
            GlobalVariable1.EndProgressBar()
            Try
                ' Adds the sheet after the active one; the new sheet becomes active, and
                ' everything below writes to it.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(Missing.Value, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))


                ' The base name goes through GlobalVariable1.ListOfSheetNames. Its result is kept
                ' in the class-level SheetFileName and becomes the tab name.
                Dim SheetName As String = "SundryDebtorsLedgers"
                Try
                    ' If renaming fails, the error is swallowed and the sheet keeps the name Excel
                    ' gave it.
                    SheetFileName = GlobalVariable1.ListOfSheetNames(SheetName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName

                Catch

                End Try

                ' The selection stays on the whole sheet, so the bold below applies to every cell,
                ' not just A1.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                Globals.ThisAddIn.Application.Selection.ClearContents()

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "No Records Found"
                Globals.ThisAddIn.Application.Selection.Font.Bold = True
                Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' This return skips EmpRow, the AutoFilter toggle and the deletion of test_Db.XML,
                ' which run only after a sheet of data is written.
                Exit Sub
            Catch ex As Exception

            End Try
            ' Reached only if a step in the Try above threw, so the new sheet may exist without
            ' its message.
            Exit Sub
        End If
        ' The first argument (Before) is omitted, and the second (After) is the sheet that is
        ' active now, looked up by its name.
        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(Missing.Value, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))


        Dim SheetName1 As String = "SundryDebtorsLedgers"
        Try

            ' SheetFileName is a class-level field, so it keeps this name after the method
            ' returns.
            SheetFileName = GlobalVariable1.ListOfSheetNames(SheetName1)
            Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName

        Catch

        End Try

        Try
            GlobalVariable1.Delimiters()
        Catch ex As Exception

        End Try

        For i As Integer = 0 To DGV_DisplayExt.Columns.Count - 1
            ' Row 1 gets the grid's header texts; data is pasted from row 3, so row 2 stays empty.
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = DGV_DisplayExt.Columns(i).HeaderText.ToString()
        Next i
        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").EntireRow.Font.Bold = True
        ' Headers are left out of the copy because they were already written to row 1 above.
        DGV_DisplayExt.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        ' RowCount is above zero on this path and the grid has six columns, so the selection is
        ' never empty when GetClipboardContent reads it.
        DGV_DisplayExt.SelectAll()
        ' The Unicode text form holds one line per grid row with tab-separated cells, in the
        ' grid's row order.
        Dim dataText As String = TryCast(DGV_DisplayExt.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
        ' Data goes to the sheet through the system clipboard, replacing whatever the user had
        ' copied.
        Clipboard.SetText(dataText, TextDataFormat.UnicodeText)

        Globals.ThisAddIn.Application.ActiveSheet.Range("A3").Select()
        ' Paste parses the tab-separated text into cells starting at the selected A3.
        Globals.ThisAddIn.Application.ActiveSheet.Paste()

        ' Later lines reach the sheet again through Application.ActiveSheet, not through the
        ' reference passed here.
        releaseObject1(Globals.ThisAddIn.Application.ActiveSheet)
        Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
        Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
        ' Top and left alignment cover the whole used range, including the header row, until row 1
        ' is centred further down.
        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
        Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
        ' Selecting row 2 before freezing keeps row 1 fixed while scrolling.
        Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select
        Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

        ' Centres the header texts both ways, overriding the top and left alignment set on the
        ' used range.
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.Horizontalalignment = Excel.XlHAlign.xlHAlignCenter
        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
        ' Autofit runs again after the header row is bolded and centred, since bold text can need
        ' a wider column.
        Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
        ' Caps every used column at 80 wide and wraps its text, so long narrations or ledger names
        ' do not make columns extremely wide.
        For i As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select

            If Globals.ThisAddIn.Application.selection.ColumnWidth > 80 Then
                Globals.ThisAddIn.Application.selection.ColumnWidth = 80
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
            End If
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select
        Next
        Try
            ' Right-aligns columns A, D, E and F, overriding the left alignment applied to the
            ' used range and column A above.
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
            Globals.ThisAddIn.Application.Selection.EntireColumn.Select
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
            ' Grid columns 0 to 5 land in A to F, so D holds the voucher number and E and F hold
            ' the two amount columns.
            Globals.ThisAddIn.Application.Cells(1, 4).EntireColumn.Select
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
            Globals.ThisAddIn.Application.Cells(1, 5).EntireColumn.Select
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
            Globals.ThisAddIn.Application.Cells(1, 6).EntireColumn.Select
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
            Globals.ThisAddIn.Application.cells(1, 1).Select()
        Catch ex As Exception

        End Try

        Try
            ' Comma style formats the amount columns; it shows separators only for cells that
            ' Excel holds as numbers after the paste.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select
            Globals.ThisAddIn.Application.Selection.Style = "Comma"
        Catch ex As Exception

        End Try

        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
        GlobalVariable1.EndProgressBar()
        Try
            ' Removes the file the parse fallback loaded, if one was written during this run.
            If System.IO.File.Exists(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") = True Then
                System.IO.File.Delete(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
            End If
        Catch ex As Exception
        End Try
        GlobalVariable1.FreezeHeaderRow()
        Try
            GlobalVariable1.HormoniseColName()
        Catch ex As Exception

        End Try
        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
        Catch ex As Exception
            ' Runs only when the main block throws, and switches both settings back on before the
            ' closing steps.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
        Try
            ' Runs after the main block whether it finished or threw, but not after either early
            ' Exit Sub.
            EmpRow()
        Catch ex As Exception

        End Try
        Try
            Globals.ThisAddIn.Application.Range("A1").Select()
            ' AutoFilter with no arguments toggles the filter on the region around A1. If a filter
            ' is already on, this call removes it.
            Globals.ThisAddIn.Application.Selection.AutoFilter()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' SundryDebtorsWithJournal over the Sundry Creditors ledgers: each ledger's vouchers for the
    ''' period, one grid row per entry, written to a "SundryCreditorsLedgers" sheet.
    ''' </summary>
    Private Sub SundryCreditorsWithJournal()
        ' Screen updating and alerts go off before the grid is cleared. The outer Catch near the
        ' end switches both back on if the main block throws.
        Globals.ThisAddIn.Application.ScreenUpdating = False 'Turn ScreenUpdating off
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' DGV_DisplayExt is the same grid SundryDebtorsWithJournal fills, so unbinding and
        ' clearing it here drops rows left by an earlier run of either method.
        DGV_DisplayExt.DataSource = Nothing
        DGV_DisplayExt.Rows.Clear()
        ' The outer Try reaches down to the final cell selection. After it, EmpRow and the
        ' AutoFilter toggle run in their own Try blocks.
        Try
        GlobalVariable1.StartProgressBar1()
        Dim Str_Response As String = Nothing
        GlobalVariable1.RequestXML = Nothing
        ' Ary_SundryCreditorsLedgers is the only input here that the Debtors method does not read.
        ' The date pickers, Ledger and SheetFileName are shared.
        For Each item As Object In Ary_SundryCreditorsLedgers
            Ledger = item.ToString()
            If Ledger.Contains("&") Then
                Try
                    ' Example: R & D Traders becomes R &amp; D Traders. This step stays ahead of
                    ' the accented-letter branches because their references begin with '&'.
                    Ledger = Ledger.Replace("&", "&amp;")
                Catch ex As Exception
                End Try
            End If
            If Ledger.Contains("""") Then
                Try
                    Ledger = Ledger.Replace("""", "")
                Catch ex As Exception
                End Try
            End If
            If Ledger.Contains("Â") Then
                Try
                    ' Letters are escaped one at a time, so a name holding Ô and û is rewritten by
                    ' two separate branches and carries both references.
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
            ' Lowercase letters are matched separately from capitals because Contains and Replace
            ' are case-sensitive.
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
                ' Only this last test has an Else, and it leaves the name as it is.
                Ledger = Ledger
            End If
            ' A failure anywhere up to the matching Catch ends the method, so one failed request
            ' stops the report for all remaining creditor ledgers.
            Try
            ' Example: a start date of 15 March 2023 and an end date of 31 March 2024 are sent as
            ' "15/3/2023" and "31/3/2024" inside SVFROMDATE and SVTODATE. The same period applies
            ' to every ledger in the loop.
            GlobalVariable1.RequestXML = "<ENVELOPE>" + _
                         "<HEADER>" + _
                          "<VERSION>1</VERSION>" + _
                          "<TALLYREQUEST>Export</TALLYREQUEST>" + _
                          "<TYPE>Collection</TYPE>" + _
                          "<ID>Vouchers of Party</ID>" + _
                         "</HEADER>" + _
                         "<BODY>" + _
                          "<DESC>" + _
                           "<STATICVARIABLES>" + _
                            "<EXPLODEFLAG>Yes</EXPLODEFLAG>" + _
                            "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" + _
                            "<SVFROMDATE TYPE=""Date"">""" & _
                            Dtp_StartDate_Ext.Value.Day & "/" & Dtp_StartDate_Ext.Value.Month & "/" & Dtp_StartDate_Ext.Value.Year & """</SVFROMDATE>" + _
                            "<SVTODATE TYPE=""Date"">""" & Dtp_EndDate_Ext.Value.Day & "/" & Dtp_EndDate_Ext.Value.Month & "/" & Dtp_EndDate_Ext.Value.Year & """</SVTODATE>" + _
                           "</STATICVARIABLES>" + _
                           "<TDL>" + _
                            "<TDLMESSAGE>" + _
                             "<COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No"">" + _
                              "<TYPE>VOUCHERS:LEDGER</TYPE>" + _
                              "<CHILDOF>""" & Ledger & """</CHILDOF>" + _
                              "<FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH>" + _
                             "</COLLECTION>" + _
                            "</TDLMESSAGE>" + _
                           "</TDL>" + _
                          "</DESC>" + _
                         "</BODY>" + _
                  "</ENVELOPE>"
            Str_Response = vbNullString
            ' The request built above is left in GlobalVariable1.RequestXML and not passed as an
            ' argument, so it must be assigned before this call.
            Str_Response = GlobalVariable1.Response_TallyRequest()
                Try
                    ' Tests run top to bottom and stop at the first hit. Example: a name escaped
                    ' to hold &#219; and &#226; takes the Û branch, so every '?' and U+FFFD in the
                    ' reply becomes Û.
                    If Ledger.Contains("&#194;") Then
                        Try
                            Str_Response = Str_Response.Replace("?", "Â")
                        Catch ex As Exception
                        End Try
                        Try
                            Str_Response = Str_Response.Replace("�", "Â")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#264;") Then
                        Try
                            Str_Response = Str_Response.Replace("?", "Ĉ")
                        Catch ex As Exception
                        End Try
                        Try
                            Str_Response = Str_Response.Replace("�", "Ĉ")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#202;") Then
                        Try
                            Str_Response = Str_Response.Replace("?", "Ê")
                        Catch ex As Exception
                        End Try
                        Try
                            Str_Response = Str_Response.Replace("�", "Ê")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#284;") Then
                        Try
                            Str_Response = Str_Response.Replace("?", "Ĝ")
                        Catch ex As Exception
                        End Try
                        Try
                            Str_Response = Str_Response.Replace("�", "Ĝ")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#292;") Then
                        Try
                            Str_Response = Str_Response.Replace("?", "Ĥ")
                        Catch ex As Exception
                        End Try
                        Try
                            Str_Response = Str_Response.Replace("�", "Ĥ")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#206;") Then
                        Try
                            Str_Response = Str_Response.Replace("?", "Î")
                        Catch ex As Exception
                        End Try
                        Try
                            Str_Response = Str_Response.Replace("�", "Î")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#308;") Then
                        Try
                            Str_Response = Str_Response.Replace("?", "Ĵ")
                        Catch ex As Exception
                        End Try
                        Try
                            Str_Response = Str_Response.Replace("�", "Ĵ")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#212;") Then
                        Try
                            Str_Response = Str_Response.Replace("?", "Ô")
                        Catch ex As Exception
                        End Try
                        Try
                            Str_Response = Str_Response.Replace("�", "Ô")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#348;") Then
                        Try
                            Str_Response = Str_Response.Replace("?", "Ŝ")
                        Catch ex As Exception
                        End Try
                        Try
                            Str_Response = Str_Response.Replace("�", "Ŝ")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#219;") Then
                        Try
                            Str_Response = Str_Response.Replace("?", "Û")
                        Catch ex As Exception
                        End Try
                        Try
                            Str_Response = Str_Response.Replace("�", "Û")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#372;") Then
                        Try
                            Str_Response = Str_Response.Replace("?", "Ŵ")
                        Catch ex As Exception
                        End Try
                        Try
                            Str_Response = Str_Response.Replace("�", "Ŵ")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#374;") Then
                        Try
                            Str_Response = Str_Response.Replace("?", "Ŷ")
                        Catch ex As Exception
                        End Try
                        Try
                            Str_Response = Str_Response.Replace("�", "Ŷ")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#7824;") Then
                        Try
                            Str_Response = Str_Response.Replace("?", "Ẑ")
                        Catch ex As Exception
                        End Try
                        Try
                            Str_Response = Str_Response.Replace("�", "Ẑ")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#226;") Then
                        Try
                            Str_Response = Str_Response.Replace("?", "â")
                        Catch ex As Exception
                        End Try
                        Try
                            Str_Response = Str_Response.Replace("�", "â")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#265;") Then
                        Try
                            Str_Response = Str_Response.Replace("?", "ĉ")
                        Catch ex As Exception
                        End Try
                        Try
                            Str_Response = Str_Response.Replace("�", "ĉ")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#234;") Then
                        Try
                            Str_Response = Str_Response.Replace("?", "ê")
                        Catch ex As Exception
                        End Try
                        Try
                            Str_Response = Str_Response.Replace("�", "ê")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#285;") Then
                        Try
                            Str_Response = Str_Response.Replace("?", "ĝ")
                        Catch ex As Exception
                        End Try
                        Try
                            Str_Response = Str_Response.Replace("�", "ĝ")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#293;") Then
                        Try
                            Str_Response = Str_Response.Replace("?", "ĥ")
                        Catch ex As Exception
                        End Try
                        Try
                            Str_Response = Str_Response.Replace("�", "ĥ")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#238;") Then
                        Try
                            Str_Response = Str_Response.Replace("?", "î")
                        Catch ex As Exception
                        End Try
                        Try
                            Str_Response = Str_Response.Replace("�", "î")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#309;") Then
                        Try
                            Str_Response = Str_Response.Replace("?", "ĵ")
                        Catch ex As Exception
                        End Try
                        Try
                            Str_Response = Str_Response.Replace("�", "ĵ")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#244;") Then
                        Try
                            Str_Response = Str_Response.Replace("?", "ô")
                        Catch ex As Exception
                        End Try
                        Try
                            Str_Response = Str_Response.Replace("�", "ô")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#349;") Then
                        Try
                            Str_Response = Str_Response.Replace("?", "ŝ")
                        Catch ex As Exception
                        End Try
                        Try
                            Str_Response = Str_Response.Replace("�", "ŝ")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#251;") Then
                        Try
                            Str_Response = Str_Response.Replace("?", "û")
                        Catch ex As Exception
                        End Try
                        Try
                            Str_Response = Str_Response.Replace("�", "û")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#373;") Then
                        Try
                            Str_Response = Str_Response.Replace("?", "ŵ")
                        Catch ex As Exception
                        End Try
                        Try
                            Str_Response = Str_Response.Replace("�", "ŵ")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#375;") Then
                        Try
                            Str_Response = Str_Response.Replace("?", "ŷ")
                        Catch ex As Exception
                        End Try
                        Try
                            Str_Response = Str_Response.Replace("�", "ŷ")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#7825;") Then
                        Try
                            Str_Response = Str_Response.Replace("?", "ẑ")
                        Catch ex As Exception
                        End Try
                        Try
                            Str_Response = Str_Response.Replace("�", "ẑ")
                        Catch ex As Exception
                        End Try
                    Else
                        ' No listed letter was found in the name, so question marks are deleted
                        ' instead of being mapped to a letter.
                        Str_Response = Str_Response.Replace("?", "")
                    End If
                Catch ex As Exception
                End Try
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception
                End Try
            Catch exp As Exception
                GlobalVariable1.EndProgressBar()
                ' Rows added for creditor ledgers handled before the failure remain in the grid,
                ' and no worksheet is created for them.
                MessageBox.Show("Error in Tally Connection: " + exp.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception
            End Try
            GlobalVariable1.EndProgressBar()
            PRISAREX_PF.processThread.Show("Extracting " + Ledger + " Transactions...Please wait...")
            ' An empty or Nothing reply skips this ledger only, because = treats the two alike.
            If Str_Response = vbNullString Then
                GlobalVariable1.EndProgressBar()
                Continue For
            End If
            Try
                Dim inputString As String = Str_Response
                ' Example: "Paid &quot;in full&quot;&#10;by cheque" becomes "Paid in fullby
                ' cheque".
                Dim inputRegex As New System.Text.RegularExpressions.Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim outputString As String = inputRegex.Replace(inputString, "")
                Str_Response = outputString
            Catch ex As Exception
            End Try
            Try
                ' Each U+0005 becomes a space rather than being removed, so the text on either
                ' side stays separated.
                Str_Response = Str_Response.Replace(Chr(5), " ")
            Catch ex As Exception
            End Try
            Try
                Dim Str_xDoc As New XmlDocument()
                Try
                    ' Parsing from the string is tried first. The file fallback is used only if
                    ' this throws.
                    Str_xDoc.Load(New System.IO.StringReader(Str_Response))
                Catch ex As Exception
                    ' GetNewXMLFile receives the cleaned reply. The next line reads the fixed path
                    ' under GlobalVariable1.pfFolderPath, which is deleted only after the sheet is
                    ' written.
                    GetNewXMLFile(Str_Response)
                    Str_xDoc.Load(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End Try
                Dim Str_xNodeList As XmlNodeList
                ' Only VOUCHER elements directly under ENVELOPE/BODY/DATA/COLLECTION are read. If
                ' none match, the loop below runs zero times.
                Str_xNodeList = Str_xDoc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")
                For Each Str_xNode As XmlNode In Str_xNodeList
                    Dim V_Convert_Dt As String = ""
                    Dim V_Type As String = ""
                    Dim V_NO As String = ""
                    Dim dateString As String = Nothing
                    ' The three values are read in the order DATE, type, number inside one Try. A
                    ' missing VOUCHERNUMBER alone still keeps the date and type already read.
                    Try
                        V_Convert_Dt = Str_xNode.SelectSingleNode("DATE").InnerText
                        V_Type = Str_xNode.SelectSingleNode("VOUCHERTYPENAME").InnerText
                        V_NO = Str_xNode.SelectSingleNode("VOUCHERNUMBER").InnerText
                    Catch ex As Exception
                    End Try
                    Try
                        If V_Convert_Dt IsNot Nothing AndAlso Not V_Convert_Dt = "" Then
                            ' Example: "20231115" is rearranged to "15/11/2023" for CDate, and the
                            ' stored text is "15 " & getMonthName("11") & " 2023". A value such as
                            ' "2023" is too short for Substring(6, 2), and that exception ends the
                            ' remaining vouchers of this ledger.
                            dateString = CDate(V_Convert_Dt.Substring(6, 2) & "/" & V_Convert_Dt.Substring(4, 2) & "/" & V_Convert_Dt.Substring(0, 4))
                            dateString = V_Convert_Dt.Substring(6, 2) & " " & getMonthName(V_Convert_Dt.Substring(4, 2)) & " " & V_Convert_Dt.Substring(0, 4)
                        End If
                    Catch exx As Exception
                        dateString = V_Convert_Dt.Substring(6, 2) & " " & getMonthName(V_Convert_Dt.Substring(4, 2)) & " " & V_Convert_Dt.Substring(0, 4)
                    End Try
                    Try
                        DGV_DisplayExt.Refresh() : DGV_DisplayExt.ColumnCount = 6
                    Catch ex As Exception
                    End Try
                    ' The voucher's first row. Its ledger name and amount come from the first
                    ' entry found in any of the three lists.
                    DGV_DisplayExt.Rows.Add()
                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = dateString
                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = V_Type
                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = V_NO
                    Dim nodes As XmlNodeList = Str_xNode.SelectNodes("LEDGERENTRIES.LIST")
                    ' Starts at 0 for each voucher and is not reset between the three lists.
                    Dim counter As Integer = 0
                    For Each node As XmlNode In nodes
                        If counter = 0 Then
                            Dim V_LedgerName As String = ""
                            Dim Vch_Amount As String = ""
                            Try
                                V_LedgerName = node.SelectSingleNode("LEDGERNAME").InnerText
                                Vch_Amount = node.SelectSingleNode("AMOUNT").InnerText
                            Catch ex As Exception
                            End Try
                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = V_LedgerName
                            ' Example: "-5000.00" goes to column 4 as "5000.00", and "5000.00"
                            ' goes to column 5 unchanged.
                            If Vch_Amount.Contains("-") Then
                                If Vch_Amount.Contains("=") Then
                                    ' Str(1) is the text between the first and second '=', and
                                    ' Str(0) is dropped.
                                    Dim Str() As String = Vch_Amount.Split("=")
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Str(1).Replace("-₹ ", "")
                                Else
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Vch_Amount.Replace("-", "")
                                End If
                            Else
                                If Vch_Amount.Contains("=") Then
                                    Dim Str() As String = Vch_Amount.Split("=")
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Str(1).Replace(" ₹ ", "")
                                Else
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Vch_Amount
                                End If
                            End If
                        Else
                            ' Second and later entries each get a new row that copies the
                            ' voucher's date, type and number.
                            Try
                                DGV_DisplayExt.Refresh() : DGV_DisplayExt.ColumnCount = 6
                            Catch ex As Exception
                            End Try
                            DGV_DisplayExt.Rows.Add()
                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = dateString
                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = V_Type
                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = V_NO
                            Dim V_LedgerName As String = ""
                            Dim Vch_Amount As String = ""
                            Try
                                V_LedgerName = node.SelectSingleNode("LEDGERNAME").InnerText
                                Vch_Amount = node.SelectSingleNode("AMOUNT").InnerText
                            Catch ex As Exception
                            End Try
                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = V_LedgerName
                            If Vch_Amount.Contains("-") Then
                                If Vch_Amount.Contains("=") Then
                                    Dim Str() As String = Vch_Amount.Split("=")
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Str(1).Replace("-₹ ", "")
                                Else
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Vch_Amount.Replace("-", "")
                                End If
                            Else
                                If Vch_Amount.Contains("=") Then
                                    Dim Str() As String = Vch_Amount.Split("=")
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Str(1).Replace(" ₹ ", "")
                                Else
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Vch_Amount
                                End If
                            End If
                        End If
                        counter = counter + 1
                    Next
                    ' A failure inside this list stops only its remaining entries. The inventory
                    ' allocations below are still read.
                    Try
                        Dim node_alllist As XmlNodeList = Str_xNode.SelectNodes("ALLLEDGERENTRIES.LIST")
                        For Each node As XmlNode In node_alllist
                            ' counter is 0 here only when the voucher had no LEDGERENTRIES.LIST
                            ' entry.
                            If counter = 0 Then
                                Dim V_LedgerName As String = ""
                                Dim Vch_Amount As String = ""
                                Try
                                    V_LedgerName = node.SelectSingleNode("LEDGERNAME").InnerText
                                    Vch_Amount = node.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = V_LedgerName
                                If Vch_Amount.Contains("-") Then
                                    If Vch_Amount.Contains("=") Then
                                        Dim Str() As String = Vch_Amount.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Str(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Vch_Amount.Replace("-", "")
                                    End If
                                Else
                                    If Vch_Amount.Contains("=") Then
                                        Dim Str() As String = Vch_Amount.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Str(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Vch_Amount
                                    End If
                                End If
                            Else
                                Try
                                    DGV_DisplayExt.Refresh() : DGV_DisplayExt.ColumnCount = 6
                                Catch ex As Exception
                                End Try
                                DGV_DisplayExt.Rows.Add()
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = dateString
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = V_Type
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = V_NO
                                Dim V_LedgerName As String = ""
                                Dim Vch_Amount As String = ""
                                Try
                                    V_LedgerName = node.SelectSingleNode("LEDGERNAME").InnerText
                                    Vch_Amount = node.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = V_LedgerName
                                If Vch_Amount.Contains("-") Then
                                    If Vch_Amount.Contains("=") Then
                                        Dim Str() As String = Vch_Amount.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Str(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Vch_Amount.Replace("-", "")
                                    End If
                                Else
                                    If Vch_Amount.Contains("=") Then
                                        Dim Str() As String = Vch_Amount.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Str(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Vch_Amount
                                    End If
                                End If
                            End If
                            counter = counter + 1
                        Next
                    Catch ex As Exception
                    End Try
                    Try
                        ' Example: a voucher with two inventory lines, each holding one accounting
                        ' allocation, yields two nodes here, in document order.
                        Dim node_alllist As XmlNodeList = Str_xNode.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                        For Each node As XmlNode In node_alllist
                            If counter = 0 Then
                                Dim V_LedgerName As String = ""
                                Dim Vch_Amount As String = ""
                                Try
                                    V_LedgerName = node.SelectSingleNode("LEDGERNAME").InnerText
                                    Vch_Amount = node.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = V_LedgerName
                                If Vch_Amount.Contains("-") Then
                                    If Vch_Amount.Contains("=") Then
                                        Dim Str() As String = Vch_Amount.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Str(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Vch_Amount.Replace("-", "")
                                    End If
                                Else
                                    If Vch_Amount.Contains("=") Then
                                        Dim Str() As String = Vch_Amount.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Str(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Vch_Amount
                                    End If
                                End If
                            Else
                                Try
                                    DGV_DisplayExt.Refresh() : DGV_DisplayExt.ColumnCount = 6
                                Catch ex As Exception
                                End Try
                                DGV_DisplayExt.Rows.Add()
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = dateString
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = V_Type
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = V_NO
                                Dim V_LedgerName As String = ""
                                Dim Vch_Amount As String = ""
                                Try
                                    V_LedgerName = node.SelectSingleNode("LEDGERNAME").InnerText
                                    Vch_Amount = node.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = V_LedgerName
                                If Vch_Amount.Contains("-") Then
                                    If Vch_Amount.Contains("=") Then
                                        Dim Str() As String = Vch_Amount.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Str(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Vch_Amount.Replace("-", "")
                                    End If
                                Else
                                    If Vch_Amount.Contains("=") Then
                                        Dim Str() As String = Vch_Amount.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Str(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Vch_Amount
                                    End If
                                End If
                            End If
                            counter = counter + 1
                        Next
                    Catch ex As Exception
                    End Try
                Next
            Catch ex As Exception
            End Try
        Next
        ' After all creditor ledgers are read, columns 4 and 5 of every row are cut down to digits
        ' and '.'.
        Try
            For i As Integer = 0 To DGV_DisplayExt.Rows.Count - 1
                If Not DGV_DisplayExt.Rows(i).Cells(4).Value Is Nothing Then
                    DGV_DisplayExt.Rows(i).Cells(4).Value = DGV_DisplayExt.Rows(i).Cells(4).Value.ToString().Replace("-", "")
                    Dim inputString As String = DGV_DisplayExt.Rows(i).Cells(4).Value
                    ' An empty string counts as equal to Nothing here, so empty cells are written
                    ' back without filtering.
                    If Not inputString = Nothing Then
                        For Each c As Char In inputString
                            Select Case c
                                Case "0"c To "9"c, "."c
                                Case Else
                                    inputString = inputString.Replace(c, String.Empty)
                            End Select
                        Next
                    End If
                    DGV_DisplayExt.Rows(i).Cells(4).Value = inputString
                End If
                ' Column 5 has no '-' removal step, because the character filter drops any '-' it
                ' finds.
                If Not DGV_DisplayExt.Rows(i).Cells(5).Value Is Nothing Then
                    Dim inputString As String = DGV_DisplayExt.Rows(i).Cells(5).Value
                    If Not inputString = Nothing Then
                        For Each c As Char In inputString
                            Select Case c
                                Case "0"c To "9"c, "."c
                                Case Else
                                    ' Example: "12,34,567.00" becomes "1234567.00".
                                    inputString = inputString.Replace(c, String.Empty)
                            End Select
                        Next
                    End If
                    DGV_DisplayExt.Rows(i).Cells(5).Value = inputString
                End If
            Next
        Catch ex As Exception
        End Try
        DGV_DisplayExt.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        DGV_DisplayExt.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        GlobalVariable1.GFName = "SundryCreditorsLedgers"
        ' With no rows, a sheet holding only "No Records Found" is written and the method returns
        ' early.
        If DGV_DisplayExt.RowCount = 0 Then
            GlobalVariable1.EndProgressBar()
            Try
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(Missing.Value, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim SheetName As String = "SundryCreditorsLedgers"
                Try
                    ' SheetFileName, a class-level field, receives the name returned for
                    ' "SundryCreditorsLedgers". If this fails, the sheet keeps Excel's default tab
                    ' name.
                    SheetFileName = GlobalVariable1.ListOfSheetNames(SheetName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
                Catch
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                Globals.ThisAddIn.Application.Selection.ClearContents()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "No Records Found"
                Globals.ThisAddIn.Application.Selection.Font.Bold = True
                Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' This return skips EmpRow, the AutoFilter toggle and the deletion of test_Db.XML.
                Exit Sub
            Catch ex As Exception
            End Try
            Exit Sub
        End If
        ' The new sheet is placed after the active sheet and becomes the active one for every
        ' ActiveSheet call that follows.
        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(Missing.Value, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
        Dim SheetName1 As String = "SundryCreditorsLedgers"
        Try
            SheetFileName = GlobalVariable1.ListOfSheetNames(SheetName1)
            Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
        Catch
        End Try
        Try
            GlobalVariable1.Delimiters()
        Catch ex As Exception
        End Try
        For i As Integer = 0 To DGV_DisplayExt.Columns.Count - 1
            ' Headers come from the grid's six columns, and data starts in row 3 after the paste
            ' below.
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = DGV_DisplayExt.Columns(i).HeaderText.ToString()
        Next i
        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").EntireRow.Font.Bold = True
        DGV_DisplayExt.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        DGV_DisplayExt.SelectAll()
        ' Row and column headers are left out of this text by the copy mode set just above.
        Dim dataText As String = TryCast(DGV_DisplayExt.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
        ' The user's clipboard contents are replaced by the grid text.
        Clipboard.SetText(dataText, TextDataFormat.UnicodeText)
        Globals.ThisAddIn.Application.ActiveSheet.Range("A3").Select()
        ' Paste starts at A3, the selected cell, and fills one row per line of the copied text.
        Globals.ThisAddIn.Application.ActiveSheet.Paste()
        releaseObject1(Globals.ThisAddIn.Application.ActiveSheet)
        Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
        Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
        Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
        Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select
        Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.Horizontalalignment = Excel.XlHAlign.xlHAlignCenter
        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
        Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
        ' Columns wider than 80 after autofit are narrowed to 80 and wrapped, while narrower ones
        ' keep their width.
        For i As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select
            If Globals.ThisAddIn.Application.selection.ColumnWidth > 80 Then
                Globals.ThisAddIn.Application.selection.ColumnWidth = 80
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
            End If
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select
        Next
        Try
            ' Right-aligns A (date), D (voucher number), E and F (the two amounts), overriding the
            ' left alignment set above.
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
            Globals.ThisAddIn.Application.Selection.EntireColumn.Select
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
            Globals.ThisAddIn.Application.Cells(1, 4).EntireColumn.Select
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
            Globals.ThisAddIn.Application.Cells(1, 5).EntireColumn.Select
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
            Globals.ThisAddIn.Application.Cells(1, 6).EntireColumn.Select
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
            Globals.ThisAddIn.Application.cells(1, 1).Select()
        Catch ex As Exception
        End Try
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select
            Globals.ThisAddIn.Application.Selection.Style = "Comma"
        Catch ex As Exception
        End Try
        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
        GlobalVariable1.EndProgressBar()
        Try
            ' Removes the parse-fallback file if any creditor reply needed it.
            If System.IO.File.Exists(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") = True Then
                System.IO.File.Delete(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
            End If
        Catch ex As Exception
        End Try
        GlobalVariable1.FreezeHeaderRow()
        Try
            GlobalVariable1.HormoniseColName()
        Catch ex As Exception
        End Try
        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
        Catch ex As Exception
            ' Only a throw in the main block reaches here.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
        Try
            ' EmpRow runs after the main block whether it completed or threw, but not after the
            ' early returns.
            EmpRow()
        Catch ex As Exception
        End Try
        Try
            ' Selecting A1 first makes the toggle apply to the region around the header row.
            Globals.ThisAddIn.Application.Range("A1").Select()
            Globals.ThisAddIn.Application.Selection.AutoFilter()
        Catch ex As Exception
        End Try
    End Sub

End Class
