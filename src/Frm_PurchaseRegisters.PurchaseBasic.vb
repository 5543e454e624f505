' Builds purchase-register worksheets in the Excel add-in from voucher XML returned by
' Response_TallyRequest. Code4Vouchers chooses a path from the selected tab. The basic path calls
' PurchaseBasic. The month path loops over the months chosen in a dialog, sets Month_StartDate and
' Month_EndDate for each one, calls a monthly export, and may move the sheets it made into a new
' saved workbook. PurchaseBasic sets RequestXML and gReSecFld before calling
' Response_TallyRequest, expands each VOUCHER into grid rows in DGV_Display_Vch, and copies that
' grid into a new sheet through the clipboard. It then formats the sheet, drops columns by header
' text, fills activity-log globals and may sort and start the trendline routines, passing state
' through module-level fields rather than parameters.
Imports System.Text.RegularExpressions
Imports System.Xml
Imports System.Data.Odbc
Imports System.IO
Imports T_CAAT.GlobalVariable1
Imports System.Math
Imports System.Drawing.Imaging
Imports System
Imports System.IO.Path
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Threading.Thread
Imports System.Drawing.Drawing2D
Imports System.Diagnostics.Process

Partial Public Class Frm_PurchaseRegisters
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the export chosen by the selected tab: "Input" builds the basic register and
    ''' "MonthWise" builds one sheet per chosen month. Alerts and screen updating stay off until the
    ''' end of this method.
    ''' </summary>
    Private Sub Code4Vouchers()
        ' With alerts off, the sheet move and the SaveAs below raise no prompts, so an existing
        ' file at the target path is overwritten without asking.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try


        ' Only the tab names "Input" and "MonthWise" start any work. With any other tab selected,
        ' the method goes straight to EndProgressBar and Me.Close.
        If TabControl1.SelectedTab.Name = "Input" Then
            ' PurchaseBasic ends the progress bar and closes the form on several of its own exits,
            ' so the EndProgressBar and Me.Close calls below run a second time after it returns.
            PurchaseBasic()
        ElseIf TabControl1.SelectedTab.Name = "MonthWise" Then
            ' The move step indexes this list from 0, so it must hold only the sheet names made in
            ' this run.
            Ary_SelectedMonthNames.Clear()
            Try
                ' The loop below reads Ary_Vch_MonthList, Mon_Year, MonEndYear and the save
                ' settings after this dialog closes. Any exception from the dialog is swallowed,
                ' and the loop then uses whatever values those already hold.
                Dim objfrm5 As New Frm_VouchersMonthly
                objfrm5.ShowDialog()
            Catch ex As Exception

            End Try
            ' Becomes False only when an exception escapes the month loop. In that case nothing is
            ' moved or saved, even for the months that finished before the error.
            Dim monthsDone As Boolean = True
            Try
                ' April to December take Mon_Year and January to March take MonEndYear, so one
                ' financial year runs from April to March. For example, with Mon_Year 2023 and
                ' MonEndYear 2024, April gives "01/04/2023" to "30/04/2023" and January gives
                ' "01/01/2024" to "31/01/2024". Dates are built as dd/MM/yyyy strings.
                For i = 0 To Ary_Vch_MonthList.Count - 1
                    ' A name that matches none of the twelve branches below leaves Month_StartDate
                    ' and Month_EndDate holding whatever they held before, so that month would be
                    ' exported with the previous month's range.
                    MonthName = Ary_Vch_MonthList.Item(i).ToString
                    If MonthName = "AllVch_April" Then
                        Month_StartDate = "01/04/" & Mon_Year & ""
                        Month_EndDate = "30/04/" & Mon_Year & ""

                    ElseIf MonthName = "AllVch_May" Then
                        Month_StartDate = "01/05/" & Mon_Year & ""
                        Month_EndDate = "31/05/" & Mon_Year & ""

                    ElseIf MonthName = "AllVch_June" Then
                        Month_StartDate = "01/06/" & Mon_Year & ""
                        Month_EndDate = "30/06/" & Mon_Year & ""

                    ElseIf MonthName = "AllVch_July" Then
                        Month_StartDate = "01/07/" & Mon_Year & ""
                        Month_EndDate = "31/07/" & Mon_Year & ""

                    ElseIf MonthName = "AllVch_August" Then
                        Month_StartDate = "01/08/" & Mon_Year & ""
                        Month_EndDate = "31/08/" & Mon_Year & ""

                    ElseIf MonthName = "AllVch_September" Then
                        Month_StartDate = "01/09/" & Mon_Year & ""
                        Month_EndDate = "30/09/" & Mon_Year & ""

                    ElseIf MonthName = "AllVch_October" Then
                        Month_StartDate = "01/10/" & Mon_Year & ""
                        Month_EndDate = "31/10/" & Mon_Year & ""

                    ElseIf MonthName = "AllVch_November" Then
                        Month_StartDate = "01/11/" & Mon_Year & ""
                        Month_EndDate = "30/11/" & Mon_Year & ""

                    ElseIf MonthName = "AllVch_December" Then
                        Month_StartDate = "01/12/" & Mon_Year & ""
                        Month_EndDate = "31/12/" & Mon_Year & ""

                    ElseIf MonthName = "AllVch_January" Then
                        Month_StartDate = "01/01/" & MonEndYear & ""
                        Month_EndDate = "31/01/" & MonEndYear & ""

                    ElseIf MonthName = "AllVch_February" Then
                        Dim febDays As String = "28"
                        ' This is the Gregorian leap rule. For example, 2024 gives 29, 2100 gives
                        ' 28 and 2000 gives 29.
                        If Val(MonEndYear) Mod 4 = 0 AndAlso (Val(MonEndYear) Mod 100 <> 0 OrElse Val(MonEndYear) Mod 400 = 0) Then febDays = "29"
                        Month_StartDate = "01/02/" & MonEndYear & ""
                        ' Val turns MonEndYear into a number only for the leap test. The date text
                        ' still uses MonEndYear exactly as given.
                        Month_EndDate = febDays & "/02/" & MonEndYear & ""

                    ElseIf MonthName = "AllVch_March" Then
                        Month_StartDate = "01/03/" & MonEndYear & ""
                        Month_EndDate = "31/03/" & MonEndYear & ""
                    End If
                    ' With no ledger checked, the whole month is exported. Otherwise the month is
                    ' limited to the checked ledgers.
                    If Chk_SelectLedger1.CheckedItems.Count = 0 Then
                        ' No dates are passed as arguments. The range for this month is left in
                        ' Month_StartDate and Month_EndDate just before either call.
                        PurchaseVouchers_MonthlyReports()
                    Else
                        PurchaseVouchers_MonthlyLedgerWise()
                    End If
                Next
            Catch ex As Exception
                ' The catch sits outside the loop, so an exception in one month also skips every
                ' month after it.
                monthsDone = False
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
            ' The flag is compared as the text "True", not as a Boolean.
            If Vch_WrkbkSaveLocationStatus = "True" AndAlso monthsDone Then
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Dim score As Integer = 0
                ' The case is chosen by the count of Ary_SelectedMonthNames, the sheets made in
                ' this run, and the names come from that same list. A count of
                ' 0 or above 12 matches no case, nothing is moved, and the SaveAs below saves
                ' whichever workbook is active.
                score = Ary_SelectedMonthNames.Count
                Select Case score
                    Case 1
                        ' The first call selects the sheets as one group and the second makes the
                        ' first one active. Move with no destination then copies the group into a
                        ' new workbook, which becomes the active workbook.
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(New String() {Ary_SelectedMonthNames(0)}).Select()
                        Globals.ThisAddIn.Application.Sheets(Ary_SelectedMonthNames(0)).Activate()
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(New String() {Ary_SelectedMonthNames(0)}).Move()
                    ' Cases 2 to 12 repeat the three steps of case 1 with one more name in each
                    ' group. In every case the sheet activated before the move is the first name
                    ' in the list.
                    Case 2
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(New String() {Ary_SelectedMonthNames(0), Ary_SelectedMonthNames(1)}).Select()
                        Globals.ThisAddIn.Application.Sheets(Ary_SelectedMonthNames(0)).Activate()
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(New String() {Ary_SelectedMonthNames(0), Ary_SelectedMonthNames(1)}).Move()
                    Case 3
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(New String() {Ary_SelectedMonthNames(0), Ary_SelectedMonthNames(1), Ary_SelectedMonthNames(2)}).Select()
                        Globals.ThisAddIn.Application.Sheets(Ary_SelectedMonthNames(0)).Activate()
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(New String() {Ary_SelectedMonthNames(0), Ary_SelectedMonthNames(1), Ary_SelectedMonthNames(2)}).Move()

                    Case 4
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(New String() {Ary_SelectedMonthNames(0), Ary_SelectedMonthNames(1), Ary_SelectedMonthNames(2), Ary_SelectedMonthNames(3)}).Select()
                        Globals.ThisAddIn.Application.Sheets(Ary_SelectedMonthNames(0)).Activate()
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(New String() {Ary_SelectedMonthNames(0), Ary_SelectedMonthNames(1), Ary_SelectedMonthNames(2), Ary_SelectedMonthNames(3)}).Move()
                    Case 5
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(New String() {Ary_SelectedMonthNames(0), Ary_SelectedMonthNames(1), Ary_SelectedMonthNames(2), Ary_SelectedMonthNames(3), Ary_SelectedMonthNames(4)}).Select()
                        Globals.ThisAddIn.Application.Sheets(Ary_SelectedMonthNames(0)).Activate()
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(New String() {Ary_SelectedMonthNames(0), Ary_SelectedMonthNames(1), Ary_SelectedMonthNames(2), Ary_SelectedMonthNames(3), Ary_SelectedMonthNames(4)}).Move()
                    Case 6
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(New String() {Ary_SelectedMonthNames(0), Ary_SelectedMonthNames(1), Ary_SelectedMonthNames(2), Ary_SelectedMonthNames(3), Ary_SelectedMonthNames(4), Ary_SelectedMonthNames(5)}).Select()
                        Globals.ThisAddIn.Application.Sheets(Ary_SelectedMonthNames(0)).Activate()
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(New String() {Ary_SelectedMonthNames(0), Ary_SelectedMonthNames(1), Ary_SelectedMonthNames(2), Ary_SelectedMonthNames(3), Ary_SelectedMonthNames(4), Ary_SelectedMonthNames(5)}).Move()
                    Case 7
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(New String() {Ary_SelectedMonthNames(0), Ary_SelectedMonthNames(1), Ary_SelectedMonthNames(2), Ary_SelectedMonthNames(3), Ary_SelectedMonthNames(4), Ary_SelectedMonthNames(5), Ary_SelectedMonthNames(6)}).Select()
                        Globals.ThisAddIn.Application.Sheets(Ary_SelectedMonthNames(0)).Activate()
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(New String() {Ary_SelectedMonthNames(0), Ary_SelectedMonthNames(1), Ary_SelectedMonthNames(2), Ary_SelectedMonthNames(3), Ary_SelectedMonthNames(4), Ary_SelectedMonthNames(5), Ary_SelectedMonthNames(6)}).Move()
                    Case 8
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(New String() {Ary_SelectedMonthNames(0), Ary_SelectedMonthNames(1), Ary_SelectedMonthNames(2), Ary_SelectedMonthNames(3), Ary_SelectedMonthNames(4), Ary_SelectedMonthNames(5), Ary_SelectedMonthNames(6), Ary_SelectedMonthNames(7)}).Select()
                        Globals.ThisAddIn.Application.Sheets(Ary_SelectedMonthNames(0)).Activate()
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(New String() {Ary_SelectedMonthNames(0), Ary_SelectedMonthNames(1), Ary_SelectedMonthNames(2), Ary_SelectedMonthNames(3), Ary_SelectedMonthNames(4), Ary_SelectedMonthNames(5), Ary_SelectedMonthNames(6), Ary_SelectedMonthNames(7)}).Move()
                    Case 9
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(New String() {Ary_SelectedMonthNames(0), Ary_SelectedMonthNames(1), Ary_SelectedMonthNames(2), Ary_SelectedMonthNames(3), Ary_SelectedMonthNames(4), Ary_SelectedMonthNames(5), Ary_SelectedMonthNames(6), Ary_SelectedMonthNames(7), Ary_SelectedMonthNames(8)}).Select()
                        Globals.ThisAddIn.Application.Sheets(Ary_SelectedMonthNames(0)).Activate()
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(New String() {Ary_SelectedMonthNames(0), Ary_SelectedMonthNames(1), Ary_SelectedMonthNames(2), Ary_SelectedMonthNames(3), Ary_SelectedMonthNames(4), Ary_SelectedMonthNames(5), Ary_SelectedMonthNames(6), Ary_SelectedMonthNames(7), Ary_SelectedMonthNames(8)}).Move()
                    Case 10
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(New String() {Ary_SelectedMonthNames(0), Ary_SelectedMonthNames(1), Ary_SelectedMonthNames(2), Ary_SelectedMonthNames(3), Ary_SelectedMonthNames(4), Ary_SelectedMonthNames(5), Ary_SelectedMonthNames(6), Ary_SelectedMonthNames(7), Ary_SelectedMonthNames(8), Ary_SelectedMonthNames(9)}).Select()
                        Globals.ThisAddIn.Application.Sheets(Ary_SelectedMonthNames(0)).Activate()
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(New String() {Ary_SelectedMonthNames(0), Ary_SelectedMonthNames(1), Ary_SelectedMonthNames(2), Ary_SelectedMonthNames(3), Ary_SelectedMonthNames(4), Ary_SelectedMonthNames(5), Ary_SelectedMonthNames(6), Ary_SelectedMonthNames(7), Ary_SelectedMonthNames(8), Ary_SelectedMonthNames(9)}).Move()
                    Case 11
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(New String() {Ary_SelectedMonthNames(0), Ary_SelectedMonthNames(1), Ary_SelectedMonthNames(2), Ary_SelectedMonthNames(3), Ary_SelectedMonthNames(4), Ary_SelectedMonthNames(5), Ary_SelectedMonthNames(6), Ary_SelectedMonthNames(7), Ary_SelectedMonthNames(8), Ary_SelectedMonthNames(9), Ary_SelectedMonthNames(10)}).Select()
                        Globals.ThisAddIn.Application.Sheets(Ary_SelectedMonthNames(0)).Activate()
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(New String() {Ary_SelectedMonthNames(0), Ary_SelectedMonthNames(1), Ary_SelectedMonthNames(2), Ary_SelectedMonthNames(3), Ary_SelectedMonthNames(4), Ary_SelectedMonthNames(5), Ary_SelectedMonthNames(6), Ary_SelectedMonthNames(7), Ary_SelectedMonthNames(8), Ary_SelectedMonthNames(9), Ary_SelectedMonthNames(10)}).Move()
                    Case 12
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(New String() {Ary_SelectedMonthNames(0), Ary_SelectedMonthNames(1), Ary_SelectedMonthNames(2), Ary_SelectedMonthNames(3), Ary_SelectedMonthNames(4), Ary_SelectedMonthNames(5), Ary_SelectedMonthNames(6), Ary_SelectedMonthNames(7), Ary_SelectedMonthNames(8), Ary_SelectedMonthNames(9), Ary_SelectedMonthNames(10), Ary_SelectedMonthNames(11)}).Select()
                        Globals.ThisAddIn.Application.Sheets(Ary_SelectedMonthNames(0)).Activate()
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(New String() {Ary_SelectedMonthNames(0), Ary_SelectedMonthNames(1), Ary_SelectedMonthNames(2), Ary_SelectedMonthNames(3), Ary_SelectedMonthNames(4), Ary_SelectedMonthNames(5), Ary_SelectedMonthNames(6), Ary_SelectedMonthNames(7), Ary_SelectedMonthNames(8), Ary_SelectedMonthNames(9), Ary_SelectedMonthNames(10), Ary_SelectedMonthNames(11)}).Move()
                End Select
                ' ChDir sets the process's current directory to the save folder before the save.
                ' The SaveAs path below is built from that same folder and Vch_WrkbkName.
                ChDir(Vch_WrkbkSaveLocation)
                ' Because of the Move above, this saves the new workbook and leaves the source
                ' workbook unsaved. xlOpenXMLWorkbook matches the .xlsx extension added here.
                Globals.ThisAddIn.Application.ActiveWorkbook.SaveAs(Vch_WrkbkSaveLocation & "\" & Vch_WrkbkName & ".xlsx", Excel.XlFileFormat.xlOpenXMLWorkbook)
            End If
        End If

        ' Reached only when neither tab path lets an exception escape. An escaping exception skips
        ' these two calls and goes straight to the Finally.
        EndProgressBar()
        Me.Close()
        Finally
        ' Alerts and screen updating are restored on both tab paths, including when an exception
        ' escapes.
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try
    End Sub



    ''' <summary>
    ''' Exports purchase vouchers for the basic register. It checks the chosen period, requests the
    ''' voucher data and expands every voucher into one grid row per ledger entry. It can add ledger
    ''' grouping from an ODBC source, then writes the grid into a new worksheet that it trims to the
    ''' options ticked on the form. Problems are reported in message boxes. Many step-level
    ''' exceptions are swallowed, so a failing optional step does not stop the export.
    ''' </summary>
    Private Sub PurchaseBasic()

        ' ScreenUpdating is turned back on at the connection-error, parse-error, empty-grid and
        ' normal exits. DisplayAlerts is restored only at the normal end and in the final catch.
        Globals.ThisAddin.Application.DisplayAlerts = False
        Globals.ThisAddin.Application.ScreenUpdating = False

        Try
            ' Only the date parts are compared, so a start and end on the same day are accepted.
            ' This exit comes before the progress bar starts and does not close the form itself.
            If Dtp_StartDate_Vch.Value.Date > Dtp_EndDate_Vch.Value.Date Then
                MessageBox.Show("Check the Start and End Period dates.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            Else

            End If

            ' Each exit after this point calls EndProgressBar.
            Call STartProgressBar()

            Dim Response_PerformGateRequest As String = Nothing

            ' Cleared first, so that if neither request option is checked, RequestXML stays
            ' Nothing and that is the value gReSecFld receives.
            RequestXML = Nothing
            Try
                ' The gateway option asks for the report with no period variables, so the date
                ' pickers do not limit it. The custom option below adds SVFROMDATE and SVTODATE
                ' taken from the pickers.
                If Rb_TallyGateway_Vch.Checked Then
                    RequestXML = "<ENVELOPE>" & _
                      "<HEADER>" & _
                      "<VERSION>1</VERSION>" & _
                      "<TALLYREQUEST>Export</TALLYREQUEST>" & _
                      "<TYPE>Data</TYPE>" & _
                      "<ID>Purchase Vouchers</ID>" & _
                      "</HEADER>" & _
                      "<BODY>" & _
                      "<DESC>" & _
                        "<STATICVARIABLES>" & _
                          "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & _
                        "</STATICVARIABLES>" & _
                        "<TDL>" & _
                          "<TDLMESSAGE>" & _
                            "<REPORT NAME=""Purchase Vouchers"" ISMODIFY=""Yes"">" & _
                            "</REPORT>" & _
                          "</TDLMESSAGE>" & _
                        "</TDL>" & _
                      "</DESC>" & _
                      "</BODY>" & _
                      "</ENVELOPE>"
                ElseIf Rb_Custom_Vch.Checked Then
                    ' Day, month and year are joined without zero padding. For example, a period
                    ' from 5 March 2024 to 31 March 2024 gives 5/3/2024 and 31/3/2024. The Chr(34)
                    ' pieces put double quotes around the TYPE attribute value "Date".
                    RequestXML = "<ENVELOPE>" & _
                          "<HEADER>" & _
                          "<VERSION>1</VERSION>" & _
                          "<TALLYREQUEST>Export</TALLYREQUEST>" & _
                          "<TYPE>Data</TYPE>" & _
                          "<ID>Purchase Vouchers</ID>" & _
                          "</HEADER>" & _
                          "<BODY>" & _
                          "<DESC>" & _
                            "<STATICVARIABLES>" & _
                            "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & _
                              "<SVFROMDATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Dtp_StartDate_Vch.Value.Day & "/" & Dtp_StartDate_Vch.Value.Month & "/" & Dtp_StartDate_Vch.Value.Year & "</SVFROMDATE>" & _
                              "<SVTODATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Dtp_EndDate_Vch.Value.Day & "/" & Dtp_EndDate_Vch.Value.Month & "/" & Dtp_EndDate_Vch.Value.Year & "</SVTODATE>" & _
                            "</STATICVARIABLES>" & _
                            "<TDL>" & _
                              "<TDLMESSAGE>" & _
                                "<REPORT NAME=""Purchase Vouchers"" ISMODIFY=""Yes"">" & _
                                "</REPORT>" & _
                              "</TDLMESSAGE>" & _
                            "</TDL>" & _
                          "</DESC>" & _
                          "</BODY>" & _
                          "</ENVELOPE>"
                End If

                Try
                    ' gReSecFld keeps the request text. It is copied into ALgReSecFld for the
                    ' activity log further down.
                    gReSecFld = RequestXML
                Catch ex As Exception

                End Try
                Response_PerformGateRequest = Nothing
                ' Any exception from the request goes to the outer catch of this block, which
                ' reports a connection error and ends the export.
                Response_PerformGateRequest = Response_TallyRequest()
                Try
                    ' Every question mark is removed from the response text. When the response is
                    ' Nothing, Replace throws and the empty catch leaves it Nothing, which the
                    ' check further down turns into a silent exit.
                    Response_PerformGateRequest = Response_PerformGateRequest.Replace("?", "")
                Catch ex As Exception

                End Try

                Try
                    ' HttpReplace is called here and again right after this block, so after a
                    ' successful request it runs twice. Both calls ignore their own exceptions.
                    Call HttpReplace()
                Catch ex As Exception

                End Try

            Catch ex As Exception

                ' Reached when building the request or calling Response_TallyRequest throws. The
                ' progress bar ends, ScreenUpdating comes back on, and the export stops after the
                ' message.
                Call EndProgressBar()

                Globals.ThisAddin.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Exit Sub

            End Try

            Try
                Call HttpReplace()
            Catch ex As Exception

            End Try

            ' In VB string comparison Nothing and an empty string are equal, so both a missing and
            ' an empty response end the export here without any message.
            If Response_PerformGateRequest = Nothing Then
                Call EndProgressBar()
                Exit Sub
            End If

            Try
                Dim st As String = Response_PerformGateRequest
                ' Removes the encoded carriage-return, line-feed and &quot; entities before
                ' parsing, so they never reach the narration or other text fields. For example,
                ' "Paid&#13;&#10;cash" becomes "Paidcash". The pattern is compiled again on each
                ' call.
                Dim rgxPatFindSpace As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim newString As String = rgxPatFindSpace.Replace(st, "")
                Response_PerformGateRequest = newString
            Catch ex As Exception

            End Try

            Try
                Dim xmlDoc As New XmlDocument()
                ' With no resolver, the parser does not fetch external DTDs or entities named in
                ' the response.
                xmlDoc.XmlResolver = Nothing
                Try
                    ' The response is first parsed in memory. If that fails, GetNewXMLFile is
                    ' given the same text and the document is loaded from test_Db.XML under
                    ' pfFolderPath, which this method deletes again near its end. A failure of
                    ' that second load reaches the outer catch and stops the export.
                    xmlDoc.Load(New StringReader(Response_PerformGateRequest))
                Catch ex As Exception

                    GetNewXMLFile(Response_PerformGateRequest)
                    xmlDoc.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")

                End Try
                Dim xList As XmlNodeList
                ' The path is absolute, so only VOUCHER elements in exactly this nesting are read.
                ' A response with another structure gives an empty list, which later leads to the
                ' no-records exit.
                xList = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/TALLYMESSAGE/VOUCHER")

                ' Each voucher adds at least one grid row. Each header field is read in its own
                ' Try because SelectSingleNode returns Nothing for a missing element and InnerText
                ' then throws, so that field simply stays Nothing.
                For Each xx_node As XmlNode In xList

                    Dim Dt As String = Nothing
                    Dim VchTyp As String = Nothing
                    Dim VchNum As String = Nothing
                    Dim LedgName As String = Nothing
                    Dim narration As String = Nothing
                    Dim LedgerGSTIN As String = Nothing
                    Dim GSTRegType As String = Nothing
                    Dim Statename As String = Nothing
                    Dim PlaceOfSupply As String = Nothing

                    Try
                        Dt = xx_node.SelectSingleNode("DATE").InnerText
                    Catch ex As Exception

                    End Try

                    Try
                        VchTyp = xx_node.SelectSingleNode("VOUCHERTYPENAME").InnerText
                    Catch ex As Exception

                    End Try

                    Try
                        VchNum = xx_node.SelectSingleNode("VOUCHERNUMBER").InnerText
                    Catch ex As Exception

                    End Try

                    Try
                        LedgName = xx_node.SelectSingleNode("PARTYLEDGERNAME").InnerText
                    Catch ex As Exception

                    End Try

                    Try
                        narration = xx_node.SelectSingleNode("NARRATION").InnerText
                    Catch ex As Exception

                    End Try

                    Try
                        LedgerGSTIN = xx_node.SelectSingleNode("PARTYGSTIN").InnerText
                    Catch ex As Exception

                    End Try

                    Try
                        GSTRegType = xx_node.SelectSingleNode("GSTREGISTRATIONTYPE").InnerText
                    Catch ex As Exception

                    End Try

                    Try
                        Statename = xx_node.SelectSingleNode("STATENAME").InnerText
                    Catch ex As Exception

                    End Try

                    Try
                        PlaceOfSupply = xx_node.SelectSingleNode("PLACEOFSUPPLY").InnerText
                    Catch ex As Exception

                    End Try

                    Dim newDate As String = Nothing

                    Try
                        If Not Dt Is Nothing AndAlso Dt <> "" Then
                            ' DATE is read as yyyyMMdd. The CDate result is replaced by the next
                            ' line, so CDate only decides whether the try or the catch builds the
                            ' text, and both build the same text. For example, "20240315" gives
                            ' "15 " & getMonthName("03") & " 2024".
                            newDate = CDate(Dt.Substring(6, 2) & "/" & Dt.Substring(4, 2) & "/" & Dt.Substring(0, 4))

                            newDate = Dt.Substring(6, 2) & " " & getMonthName(Dt.Substring(4, 2)) & " " & Dt.Substring(0, 4)
                        End If
                    Catch ex As Exception
                        ' If DATE is shorter than eight characters, Substring throws again here,
                        ' outside any inner Try, and the outer handler stops the whole export.
                        newDate = Dt.Substring(6, 2) & " " & getMonthName(Dt.Substring(4, 2)) & " " & Dt.Substring(0, 4)
                    End Try

                    ' The grid columns are laid out as follows: 0 date, 1 ledger name, 2 voucher
                    ' type, 3 voucher number, 4 amounts containing a minus sign, 5 other amounts,
                    ' 6 party ledger, 7 narration, 8 and 9 the group values from the ODBC lookup,
                    ' and 10 to 13 GSTIN, registration type, state and place of supply. The pasted
                    ' sheet follows this same order until columns are deleted.
                    DGV_Display_Vch.Rows.Add()
                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(0).Value = newDate
                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(2).Value = VchTyp
                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(3).Value = VchNum
                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(6).Value = LedgName
                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(7).Value = narration
                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(10).Value = LedgerGSTIN
                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(11).Value = GSTRegType
                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(12).Value = Statename
                    ' Columns 1, 4 and 5 of this first row stay empty until the first ledger
                    ' entry, from whichever list, fills them.
                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(13).Value = PlaceOfSupply

                    Dim xList1 As XmlNodeList
                    ' i is set to 0 once per voucher and keeps counting across LEDGERENTRIES.LIST,
                    ' ALLLEDGERENTRIES.LIST and the inventory allocations. Only the first entry
                    ' found in any of the three fills the row added above, and each later entry
                    ' adds its own row. A voucher with no entries keeps one row with columns 1, 4
                    ' and 5 empty.
                    xList1 = xx_node.SelectNodes("LEDGERENTRIES.LIST")

                    Dim i As Integer = 0

                    For Each xx_node2 As XmlNode In xList1
                        If i = 0 Then
                            Dim ldgername As String = ""
                            Dim amt As String = ""
                            Try
                                ' A missing LEDGERNAME leaves both values empty, and a missing
                                ' AMOUNT leaves only the amount empty. An empty amount has no
                                ' minus sign, so it lands in column 5 as empty text.
                                ldgername = xx_node2.SelectSingleNode("LEDGERNAME").InnerText
                                amt = xx_node2.SelectSingleNode("AMOUNT").InnerText
                            Catch ex As Exception

                            End Try
                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(1).Value = ldgername
                            ' A minus sign sends the amount to column 4, and any other text goes
                            ' to column 5. When the text holds "=", only the piece after the first
                            ' "=" is kept, with the rupee marker stripped. For example, "-1500.00"
                            ' puts "1500.00" in column 4, and "2500.00" puts "2500.00" in column
                            ' 5.
                            If amt.Contains("-") Then
                                If amt.Contains("=") Then
                                    Dim PartAmt As String() = amt.Split("="c)
                                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(4).Value = PartAmt(1).Replace("-₹ ", "")
                                Else
                                    ' Replace removes every minus sign in the text, not just a
                                    ' leading one.
                                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(4).Value = amt.Replace("-", "")
                                End If
                            Else
                                If amt.Contains("=") Then
                                    Dim PartAmt As String() = amt.Split("="c)
                                    ' The positive branch strips " ₹ " with a space on each side,
                                    ' while the negative branch strips "-₹ ". Any other spacing is
                                    ' left for the digit clean-up further down.
                                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(5).Value = PartAmt(1).Replace(" ₹ ", "")
                                Else
                                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(5).Value = amt
                                End If

                            End If
                        Else
                            ' From the second entry on, a new row repeats the voucher's date,
                            ' type, number, party and GST fields, so each row carries them as well
                            ' as its own ledger and amount.
                            DGV_Display_Vch.Rows.Add()
                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(0).Value = newDate
                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(2).Value = VchTyp
                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(3).Value = VchNum
                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(6).Value = LedgName
                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(7).Value = narration
                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(10).Value = LedgerGSTIN
                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(11).Value = GSTRegType
                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(12).Value = Statename
                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(13).Value = PlaceOfSupply


                            Dim ldgername As String = ""
                            Dim amt As String = ""
                            Try
                                ldgername = xx_node2.SelectSingleNode("LEDGERNAME").InnerText
                                amt = xx_node2.SelectSingleNode("AMOUNT").InnerText
                            Catch ex As Exception

                            End Try
                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(1).Value = ldgername
                            ' The same sign and "=" rule as for the first entry decides between
                            ' column 4 and column 5.
                            If amt.Contains("-") Then
                                If amt.Contains("=") Then
                                    Dim PartAmt As String() = amt.Split("="c)
                                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(4).Value = PartAmt(1).Replace("-₹ ", "")
                                Else
                                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(4).Value = amt.Replace("-", "")
                                End If
                            Else
                                If amt.Contains("=") Then
                                    Dim PartAmt As String() = amt.Split("="c)
                                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(5).Value = PartAmt(1).Replace(" ₹ ", "")
                                Else
                                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(5).Value = amt
                                End If
                            End If


                        End If

                        ' The count continues into the next two lists instead of restarting.
                        i = i + 1
                    Next

                    ' An exception inside this Try ends the ALLLEDGERENTRIES.LIST loop for this
                    ' voucher only. Rows already added stay, and the inventory allocations below
                    ' are still read.
                    Try
                        Dim xList2 As XmlNodeList
                        xList2 = xx_node.SelectNodes("ALLLEDGERENTRIES.LIST")

                        For Each xx_node3 As XmlNode In xList2
                            ' i is 0 here only when the voucher had no LEDGERENTRIES.LIST entries,
                            ' which lets the first of these entries fill the voucher's first row.
                            If i = 0 Then
                                Dim ldgername As String = ""
                                Dim amt As String = ""
                                Try
                                    ldgername = xx_node3.SelectSingleNode("LEDGERNAME").InnerText
                                    amt = xx_node3.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try
                                DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(1).Value = ldgername
                                If amt.Contains("-") Then
                                    If amt.Contains("=") Then
                                        Dim PartAmt As String() = amt.Split("="c)
                                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(4).Value = PartAmt(1).Replace("-₹ ", "")
                                    Else
                                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(4).Value = amt.Replace("-", "")
                                    End If
                                Else
                                    If amt.Contains("=") Then
                                        Dim PartAmt As String() = amt.Split("="c)
                                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(5).Value = PartAmt(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(5).Value = amt
                                    End If

                                End If
                            Else
                                DGV_Display_Vch.Rows.Add()
                                DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(0).Value = newDate
                                DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(2).Value = VchTyp
                                DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(3).Value = VchNum
                                DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(6).Value = LedgName
                                DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(7).Value = narration
                                DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(10).Value = LedgerGSTIN
                                DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(11).Value = GSTRegType
                                DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(12).Value = Statename
                                DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(13).Value = PlaceOfSupply

                                Dim ldgername As String = ""
                                Dim amt As String = ""
                                Try
                                    ldgername = xx_node3.SelectSingleNode("LEDGERNAME").InnerText
                                    amt = xx_node3.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try
                                DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(1).Value = ldgername
                                If amt.Contains("-") Then
                                    If amt.Contains("=") Then
                                        Dim PartAmt As String() = amt.Split("="c)
                                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(4).Value = PartAmt(1).Replace("-₹ ", "")
                                    Else
                                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(4).Value = amt.Replace("-", "")
                                    End If
                                Else
                                    If amt.Contains("=") Then
                                        Dim PartAmt As String() = amt.Split("="c)
                                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(5).Value = PartAmt(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(5).Value = amt
                                    End If
                                End If
                            End If

                            i = i + 1
                        Next

                    Catch ex As Exception

                    End Try


                    Dim xListInvc As XmlNodeList
                    ' The path is relative to the voucher and matches ACCOUNTINGALLOCATIONS.LIST
                    ' under every ALLINVENTORYENTRIES.LIST, so a voucher with several stock lines
                    ' gives one row per allocation. This loop has no Try of its own, so an
                    ' exception here reaches the outer handler.
                    xListInvc = xx_node.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                    For Each xx_nodeINvc As XmlNode In xListInvc

                        ' i is 0 here only when neither earlier list had any entries for this
                        ' voucher.
                        If i = 0 Then
                            Dim ldgername As String = ""
                            Dim amt As String = ""
                            Try
                                ldgername = xx_nodeINvc.SelectSingleNode("LEDGERNAME").InnerText
                                amt = xx_nodeINvc.SelectSingleNode("AMOUNT").InnerText
                            Catch ex As Exception

                            End Try

                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(1).Value = ldgername
                            If amt.Contains("-") Then
                                If amt.Contains("=") Then
                                    Dim PartAmt As String() = amt.Split("="c)
                                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(4).Value = PartAmt(1).Replace("-₹ ", "")
                                Else
                                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(4).Value = amt.Replace("-", "")
                                End If
                            Else
                                If amt.Contains("=") Then
                                    Dim PartAmt As String() = amt.Split("="c)
                                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(5).Value = PartAmt(1).Replace(" ₹ ", "")
                                Else
                                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(5).Value = amt
                                End If

                            End If
                        Else
                            DGV_Display_Vch.Rows.Add()
                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(0).Value = newDate
                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(2).Value = VchTyp
                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(3).Value = VchNum
                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(6).Value = LedgName
                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(7).Value = narration
                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(10).Value = LedgerGSTIN
                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(11).Value = GSTRegType
                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(12).Value = Statename
                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(13).Value = PlaceOfSupply


                            Dim ldgername As String = ""
                            Dim amt As String = ""
                            Try
                                ldgername = xx_nodeINvc.SelectSingleNode("LEDGERNAME").InnerText
                                amt = xx_nodeINvc.SelectSingleNode("AMOUNT").InnerText
                            Catch ex As Exception

                            End Try
                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(1).Value = ldgername
                            If amt.Contains("-") Then
                                If amt.Contains("=") Then
                                    Dim PartAmt As String() = amt.Split("="c)
                                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(4).Value = PartAmt(1).Replace("-₹ ", "")
                                Else
                                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(4).Value = amt.Replace("-", "")
                                End If
                            Else
                                If amt.Contains("=") Then
                                    Dim PartAmt As String() = amt.Split("="c)
                                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(5).Value = PartAmt(1).Replace(" ₹ ", "")
                                Else
                                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(5).Value = amt
                                End If
                            End If

                        End If

                        i = i + 1


                    Next


                Next

            Catch ex As Exception

                ' An error while reading the vouchers stops the export. The rows added so far stay
                ' in the grid, but no sheet is created.
                Call EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Globals.ThisAddin.Application.ScreenUpdating = True
                Exit Sub

            End Try

            ' One query serves both options. Columns 8 and 9 are both filled whichever box is
            ' checked, and the unwanted column is removed from the sheet later by its header text.
            If Chk_Trans_Parent_Vch.Checked Or Chk_Trans_PriGrp_Vch.Checked Then
                Try
                    Dim Odbccon As New OdbcConnection
                    Dim dt As New DataTable
                    Try
                        ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, which picks
                        ' the matching DSN. With any other size the empty connection stays, Open
                        ' fails, and the outer catch skips the whole lookup.
                        If IntPtr.Size = 4 Then
                            Odbccon = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                        ElseIf IntPtr.Size = 8 Then
                            Odbccon = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                        End If
                    Catch ex As Exception

                    End Try
                    Dim SqlQuery As String = ""
                    ' The three fields are read by position below: 0 is compared with the ledger
                    ' name, 1 goes to column 8 and 2 goes to column 9.
                    SqlQuery = ("Select $Name,$Parent,$_PrimaryGroup from ListofAllLedgers")
                    Odbccon.Open()
                    Dim Da As New OdbcDataAdapter(SqlQuery, Odbccon)

                    Da.Fill(dt)
                    Odbccon.Close()

                    ' Every ledger is compared with every grid row, so the work grows with ledgers
                    ' times rows. Matching ignores case, and a ledger that appears on several rows
                    ' fills all of them. An exception ends the lookup with only the rows filled so
                    ' far.
                    For Each row As DataRow In dt.Rows
                        For i = 0 To DGV_Display_Vch.RowCount - 1

                            If LCase(row(0)) = LCase(DGV_Display_Vch.Rows(i).Cells(1).Value) Then
                                DGV_Display_Vch.Rows(i).Cells(8).Value = row(1)
                                DGV_Display_Vch.Rows(i).Cells(9).Value = row(2)
                            End If
                        Next
                    Next
                Catch ex As Exception

                End Try

            End If

            Try
                ' Cleans both amount columns into plain numbers. Column 4 first loses its minus
                ' signs, then in both columns every character other than a digit or a period is
                ' removed. For example, "₹ 1,234.50" becomes "1234.50" and "12,00,000.00 Dr"
                ' becomes "1200000.00".
                For i = 0 To DGV_Display_Vch.Rows.Count - 1
                    If DGV_Display_Vch.Rows(i).Cells(4).Value IsNot Nothing Then
                        DGV_Display_Vch.Rows(i).Cells(4).Value = DGV_Display_Vch.Rows(i).Cells(4).Value.ToString().Replace("-", "")
                        Dim result As String = DGV_Display_Vch.Rows(i).Cells(4).Value
                        ' A cell holding an empty string skips the scan, because VB treats an
                        ' empty string as equal to Nothing.
                        If result <> Nothing Then
                            ' The loop walks the text as it was when the loop began, so
                            ' reassigning result inside it does not change what is enumerated.
                            ' Replace removes every copy of that character at once.
                            For Each C As Char In result
                                Select Case C
                                    Case "."C, "0"C, "1"C, "2"C, "3"C, "4"C, "5"C, "6"C, "7"C, "8"C, "9"C
                                    Case Else
                                        result = result.Replace(C, String.Empty)
                                End Select
                            Next
                        End If

                        DGV_Display_Vch.Rows(i).Cells(4).Value = result

                    End If

                    If DGV_Display_Vch.Rows(i).Cells(5).Value IsNot Nothing Then
                        Dim result As String = DGV_Display_Vch.Rows(i).Cells(5).Value
                        If result <> Nothing Then
                            For Each C As Char In result
                                Select Case C
                                    Case "."C, "0"C, "1"C, "2"C, "3"C, "4"C, "5"C, "6"C, "7"C, "8"C, "9"C
                                    Case Else
                                        result = result.Replace(C, String.Empty)
                                End Select
                            Next
                        End If

                        DGV_Display_Vch.Rows(i).Cells(5).Value = result

                    End If
                Next
            Catch ex As Exception

            End Try


            ' These alignments change only how the grid shows the amounts. The sheet gets its own
            ' alignment after the paste.
            DGV_Display_Vch.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_Display_Vch.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            ' If neither report option is checked, GFName keeps its earlier value, and that value
            ' then names both the sheet and the log entry.
            If Rb_Details_Vch.Checked Then
                GFName = "PurchaseRegister_Details"
            End If

            If Rb_Summary_Vch.Checked Then
                GFName = "PurchaseRegister_Summary"

            End If
            Try
                Try
                    ' The log fields below are module-level values set before TCAAT_AddTo_Table
                    ' runs. Any failure while logging is swallowed, so it does not stop the
                    ' export.
                    Call GetCompanyName()
                Catch ex As Exception

                End Try
                ALgReActualFuncName = GFName
                ALgReFirstFld = gReFirstFld
                ALgReSecFld = gReSecFld

                Try
                    ' These are read before the new sheet is added, so they record the workbook
                    ' and sheet that were active when the export began.
                    ActivityLogWrkBkName = Globals.ThisAddin.Application.ActiveWorkbook.Name
                Catch ex As Exception

                End Try
                Try
                    ActivityLogWrkShtName = Globals.ThisAddin.Application.ActiveSheet.Name
                Catch ex As Exception

                End Try
                Try
                    ActivityLogFilePath = Globals.ThisAddin.Application.ActiveWorkbook.FullName
                Catch ex As Exception

                End Try
                ALgReintFld = "Purchase - Vouchers"

                Call TCAAT_AddTo_Table(1)

            Catch ex As Exception

            End Try

            ' Each voucher adds a row, so zero rows means no VOUCHER element was read. The user is
            ' told, and the form closes before any sheet is added.
            If DGV_Display_Vch.RowCount = 0 Then
                Call EndProgressBar()
                MessageBox.Show("No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.Close()
                Globals.ThisAddin.Application.ScreenUpdating = True
                Exit Sub
            End If

            Dim oSheet As Object
            ' The first argument (Before) is left out and the second (After) is the active sheet.
            ' The new sheet therefore goes right after it and becomes the active sheet that every
            ' later ActiveSheet call works on.
            oSheet = Globals.ThisAddin.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddin.Application.ActiveWorkbook.Sheets(Globals.ThisAddin.Application.ActiveSheet.name))

            Dim sFN As String

            sFN = GFName

            Try
                Dim newSheetName As String
                ' If ListOfSheetNames or the rename throws, the sheet keeps the default name Excel
                ' gave it.
                newSheetName = ListOfSheetNames(sFN)
                Globals.ThisAddin.Application.ActiveSheet.Name = newSheetName
            Catch

            End Try

            Try
                Call Delimiters()

            Catch ex As Exception

            End Try
            ' Row 1 gets the grid's header texts. The column deletion further down finds columns
            ' by these exact texts, so renaming a grid header changes which column is removed.
            For i = 0 To DGV_Display_Vch.Columns.Count - 1
                Globals.ThisAddin.Application.ActiveSheet.cells(1, i + 1) = DGV_Display_Vch.Columns(i).HeaderText.ToString()
            Next

            Dim xlWorkSheet As Object = Globals.ThisAddin.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value

            With xlWorkSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True

                ' The data goes through the Windows clipboard. Without header text, the copied
                ' block holds only cell values, tab-separated by row. Whatever the user had on the
                ' clipboard is replaced here and cleared after the paste.
                DGV_Display_Vch.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_Display_Vch.SelectAll()
                Dim dataInClipboard As String = TryCast(DGV_Display_Vch.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(dataInClipboard, TextDataFormat.UnicodeText)

                ' The paste range starts at A2, is ColumnCount columns wide and RowCount rows
                ' tall, so 50 grid rows end on sheet row 51.
                .Range("A2:" & ConvertToLetter(DGV_Display_Vch.ColumnCount) & DGV_Display_Vch.RowCount + 1, misValue).Select()
                .Paste()
            End With
            Clipboard.Clear()
            releaseObject1(xlWorkSheet)

            Globals.ThisAddin.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddin.Application.ActiveSheet.columns.autofit
            ' The whole used range is set to top and left first. Later lines override this for the
            ' header row and for selected columns.
            Globals.ThisAddin.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddin.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

            Globals.ThisAddin.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

            ' Selecting row 2 before setting FreezePanes freezes the panes above it, so the header
            ' row stays visible while scrolling.
            Globals.ThisAddin.Application.ActiveSheet.Rows(2).Select
            Globals.ThisAddin.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddin.Application.ActiveSheet.cells(1, 1).select
            ' The header row is centred both ways and made bold, overriding the top-left alignment
            ' set for the used range.
            Globals.ThisAddin.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddin.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddin.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddin.Application.ActiveSheet.columns.autofit
            Dim c1 As Object

            ' Columns wider than 80 after autofit are capped at 80 and set to wrap, so long text
            ' grows in height instead of width.
            For c1 = 0 To Globals.ThisAddin.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddin.Application.ActiveSheet.cells(1, c1 + 1).entirecolumn.select
                If Globals.ThisAddin.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddin.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddin.Application.ActiveSheet.cells(1, c1 + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddin.Application.ActiveSheet.cells(1, c1 + 1).select
            Next

            Try
                ' No column has been deleted yet, so E and F still hold grid columns 4 and 5, the
                ' two amount columns.
                Globals.ThisAddin.Application.ActiveSheet.Columns("E:E").EntireColumn.Select
                Globals.ThisAddin.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddin.Application.ActiveSheet.Columns("F:F").EntireColumn.Select
                Globals.ThisAddin.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try


            Globals.ThisAddin.Application.ActiveSheet.cells(1, 1).select

            Try
                ' Right-aligns columns A, D, E and F, which overrides the left alignment given to
                ' column A a few lines above. Application.Cells refers to the active sheet.
                Globals.ThisAddin.Application.ActiveSheet.Range("A2").Select
                Globals.ThisAddin.Application.Selection.entirecolumn.select
                Globals.ThisAddin.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddin.Application.Cells(1, 4).entirecolumn.select
                Globals.ThisAddin.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddin.Application.Cells(1, 5).entirecolumn.select
                Globals.ThisAddin.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddin.Application.Cells(1, 6).entirecolumn.select
                Globals.ThisAddin.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddin.Application.Cells(1, 1).select
            Catch ex As Exception

            End Try

            Call FreezeHeaderRow()

            Call EndProgressBar()
            If Rb_Details_Vch.Checked Then
            ElseIf Rb_Summary_Vch.Checked Then
                Try
                    ' In a summary, every row whose column F cell is blank is deleted, which
                    ' removes rows that have an amount only in column E or none at all. This runs
                    ' before the column deletions below, so F is still grid column 5. SpecialCells
                    ' throws when no blank cell exists, and the catch ignores that.
                    Globals.ThisAddin.Application.ActiveSheet.Columns("F").SpecialCells(Excel.XlCellType.xlCellTypeBlanks).EntireRow.Delete
                Catch ex As Exception

                End Try
            End If

            Try

                Globals.ThisAddin.Application.ActiveSheet.Cells.Select
                Globals.ThisAddin.Application.ScreenUpdating = False
                ' Columns are scanned from 15 down to 1, so deleting one shifts only columns
                ' already checked. Columns past 15 are never checked. A column is removed only
                ' when its header matches and its option box is unchecked.
                Dim i = 15

                Do While i >= 1
                    If Chk_Trans_PriGrp_Vch.Checked = False Then
                        If Globals.ThisAddin.Application.ActiveSheet.Cells(1, i).Value = "PrimaryGroup" Then
                            ' Deleting the selected column shifts every column to its right one
                            ' place left.
                            Globals.ThisAddin.Application.ActiveSheet.Columns(i).Select
                            Globals.ThisAddin.Application.Selection.Delete
                        End If
                    End If

                    If Chk_Trans_Parent_Vch.Checked = False Then
                        If Globals.ThisAddin.Application.ActiveSheet.Cells(1, i).Value = "Parent" Then
                            Globals.ThisAddin.Application.ActiveSheet.Columns(i).Select
                            Globals.ThisAddin.Application.Selection.Delete
                        End If
                    End If

                    If Chk_Narration_Vch.Checked = False Then
                        If Globals.ThisAddin.Application.ActiveSheet.Cells(1, i).Value = "Narration" Then
                            Globals.ThisAddin.Application.ActiveSheet.Columns(i).Select
                            Globals.ThisAddin.Application.Selection.Delete
                        End If
                    End If

                    If Chk_PartyLedgerName_Vch.Checked = False Then
                        If Globals.ThisAddin.Application.ActiveSheet.Cells(1, i).Value = "PartyName" Then
                            Globals.ThisAddin.Application.ActiveSheet.Columns(i).Select
                            Globals.ThisAddin.Application.Selection.Delete
                        End If
                    End If

                    If Chk_PartyGSTIN_Vch.Checked = False Then
                        If Globals.ThisAddin.Application.ActiveSheet.Cells(1, i).Value = "PartyGSTIN" Then
                            Globals.ThisAddin.Application.ActiveSheet.Columns(i).Select
                            Globals.ThisAddin.Application.Selection.Delete
                        End If
                    End If

                    If Chk_GSTRegType_Vch.Checked = False Then
                        If Globals.ThisAddin.Application.ActiveSheet.Cells(1, i).Value = "GST_Registration_Type" Then
                            Globals.ThisAddin.Application.ActiveSheet.Columns(i).Select
                            Globals.ThisAddin.Application.Selection.Delete
                        End If
                    End If

                    If Chk_StateName_Vch.Checked = False Then
                        If Globals.ThisAddin.Application.ActiveSheet.Cells(1, i).Value = "State" Then
                            Globals.ThisAddin.Application.ActiveSheet.Columns(i).Select
                            Globals.ThisAddin.Application.Selection.Delete
                        End If
                    End If

                    If Chk_PlaceofSupply_Vch.Checked = False Then
                        If Globals.ThisAddin.Application.ActiveSheet.Cells(1, i).Value = "Place_of_Supply" Then
                            Globals.ThisAddin.Application.ActiveSheet.Columns(i).Select
                            Globals.ThisAddin.Application.Selection.Delete
                        End If
                    End If

                    i = i - 1
                Loop
            Catch ex As Exception

            End Try

            Globals.ThisAddin.Application.Cells(1, 1).select

            Try
                ' The fallback file is removed whether or not the fallback load was used, so no
                ' copy of the response stays on disk after the export.
                Dim fpath As String = pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML"
                If File.Exists(fpath) Then
                    File.Delete(fpath)
                End If
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddin.Application.Range("A1").Select()
                ' Applies AutoFilter to the data region that starts at A1 on the new sheet.
                Globals.ThisAddin.Application.Selection.AutoFilter
            Catch ex As Exception

            End Try

            Try
                ' Both adjustments run after the filter is set and before the empty-sheet check.
                ' Their failures are ignored, and an error in the first skips the second.
                Call HormoniseColName()

                Call HormoniseWorksheetName()
            Catch ex As Exception

            End Try

            Try
                ' Empty first five cells in row 2 mean no data row survived, for example after the
                ' summary step deleted every row. The whole sheet is then cleared and left with a
                ' single message cell. And evaluates all five reads rather than stopping at the
                ' first false one.
                If Globals.ThisAddin.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddin.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddin.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddin.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddin.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                    Globals.ThisAddin.Application.ActiveSheet.Range("A1:XFD1048576").Select
                    Globals.ThisAddin.Application.Selection.ClearContents
                    Globals.ThisAddin.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddin.Application.ActiveSheet.Columns.Autofit

                End If
            Catch ex As Exception

            End Try

            ' The workbook is saved before sorting, and with alerts off this save raises no
            ' prompts.
            If Chk_Trendlines_Vch.Checked = True Then
                Globals.ThisAddin.Application.DisplayAlerts = False
                Globals.ThisAddin.Application.ActiveWorkbook.Save()

                Dim TLSheetName As String = Nothing
                TLSheetName = Globals.ThisAddin.Application.ActiveSheet.Name
                Dim lastRow As Integer = 0
                ' The used range starts at row 1 here, so its row count is also the number of the
                ' last data row. For example, a header plus 50 rows gives 51.
                lastRow = Globals.ThisAddin.Application.ActiveSheet.UsedRange.Rows.Count
                Dim TLRange As String = ""
                TLRange = Globals.ThisAddin.Application.ActiveSheet.UsedRange.Address
                ' The address has the form first:last, such as $A$1:$N$51. The part after the
                ' colon goes through REMOVEALPHA and is joined with lastRow to give the end cell
                ' of the sort range.
                Dim TLRange1() As String = TLRange.Split(":"c)
                Dim TLRange2 As String = ""
                TLRange2 = TLRange1(1)
                TLRange2 = REMOVEALPHA(TLRange2)

                Try
                    Globals.ThisAddin.Application.ActiveSheet.Range("A2").Select
                    Globals.ThisAddin.Application.ActiveSheet.Range("A2:" & TLRange2 & lastRow & "").Select
                    ' Sorts rows 2 to lastRow ascending, with column B (the ledger name) as the
                    ' first key and column A (the date) as the second. Clearing first removes keys
                    ' left from any earlier sort on this sheet. Any sort error is ignored.
                    Globals.ThisAddin.Application.ActiveWorkbook.Worksheets(TLSheetName & "").Sort.SortFields.Clear()
                    Globals.ThisAddin.Application.ActiveWorkbook.Worksheets(TLSheetName & "").Sort.SortFields.Add(Key:=Globals.ThisAddin.Application.ActiveSheet.Range("B2:B" & lastRow), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
                    Globals.ThisAddin.Application.ActiveWorkbook.Worksheets(TLSheetName & "").Sort.SortFields.Add(Key:=Globals.ThisAddin.Application.ActiveSheet.Range("A2:A" & lastRow), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
                    With Globals.ThisAddin.Application.ActiveWorkbook.Worksheets(TLSheetName & "").Sort
                        ' SetRange covers the same rows 2 to lastRow as the keys, so the header
                        ' row is outside the sorted block whatever xlGuess decides.
                        .SetRange(Globals.ThisAddin.Application.ActiveSheet.Range("A2:" & TLRange2 & lastRow))
                        .Header = Excel.XlYesNoGuess.xlGuess
                        .MatchCase = False
                        .Orientation = Excel.Constants.xlBoth
                        .SortMethod = Excel.XlSortMethod.xlPinYin
                        .Apply()
                    End With
                    Globals.ThisAddin.Application.ActiveSheet.Range("A2").Select
                Catch ex As Exception
                End Try
            End If
            Try
                ' TL_DeleteColumn runs, and TCAAT_TrendlineStatus is set to the text "True",
                ' whether or not trendlines were asked for.
                Call TL_DeleteColumn()
                TCAAT_TrendlineStatus = "True"
                If Chk_Trendlines_Vch.Checked = True Then
                    Try
                        ' TrendLine_SheetName is read after DB_TrendLines returns, so it holds
                        ' whichever sheet is active then. Add_ParentAndPrimaryGroup runs when
                        ' either status flag holds the text "True".
                        Call DB_TrendLines()
                        TrendLine_SheetName = Globals.ThisAddin.Application.ActiveSheet.Name
                        If DB_Trendline_ParentStatus = "True" Or DB_Trendline_PrimaryGroupStatus = "True" Then
                            Call Add_ParentAndPrimaryGroup()
                        End If
                    Catch ex As Exception
                    End Try
                End If

            Catch ex As Exception

            End Try

            Globals.ThisAddin.Application.ActiveSheet.cells(1, 1).select

            ' The form closes before alerts and screen updating come back on. The caller then
            ' turns them on again and closes the form a second time.
            Me.Close()

            Globals.ThisAddin.Application.DisplayAlerts = True
            Globals.ThisAddin.Application.ScreenUpdating = True

        Catch ex As Exception
            ' The last catch handles anything not caught above. It ends the progress bar, restores
            ' alerts and screen updating, shows the message and returns to the caller.
            Call EndProgressBar()

            Globals.ThisAddin.Application.DisplayAlerts = True
            Globals.ThisAddin.Application.ScreenUpdating = True

            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Call EndProgressBar()

            Globals.ThisAddin.Application.DisplayAlerts = True
            Globals.ThisAddin.Application.ScreenUpdating = True

        End Try
    End Sub

End Class
