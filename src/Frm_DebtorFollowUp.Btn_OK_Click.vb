' Lists the Sundry Debtors ledgers from Tally on a new worksheet and, for a custom period,
' overwrites their balances with ledger-wise trial balance figures. Btn_OK_Click runs an ODBC
' query through an ADODB recordset and loads it into a QueryTable. It records the row count in
' TotRCnt and the sheet name in CurrentSheetName, then calls PeriodBalances, which reads both and
' must run while the new sheet is still active. The report step later reads CurrentSheetName and
' TotRCnt as well. Screen updating and alerts are turned off after the date check and restored on
' each exit path shown.
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Xml
Imports Microsoft.Office.Interop

Partial Public Class Frm_DebtorFollowUp
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Lists the Sundry Debtors with their balances and contact details on a Mst_DebtorFollowUp
    ''' sheet (14 columns: Name, Parent, OpeningBalance, ClosingBalance, then the ten contact
    ''' fields the report looks up), and, with "Show As Report", builds the report on it.
    ''' For a custom period the balances are those of the trial balance between the two dates.
    ''' </summary>
    Private Sub Btn_OK_Click(sender As Object, e As EventArgs) Handles Btn_OK.Click
        ' The date check runs before screen updating is turned off, so leaving here needs no
        ' restore.
        If Rb_Custom_Vch.Checked = True And Dtp_StartDate_Vch.Value.Date > Dtp_EndDate_Vch.Value.Date Then
            MessageBox.Show("Check the Start and End Period Dates.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        STartProgressBar()
        Try
            Dim conXL As Object = Nothing
            Dim recXL As Object = Nothing
            Try
                conXL = CreateObject("ADODB.Connection")
                ' A pointer size of 4 bytes means a 32-bit process, which can only load a 32-bit
                ' ODBC driver, so the DSN must match the process bitness.
                If IntPtr.Size = 4 Then
                    conXL.Open("DSN=TallyODBC_9000;")
                Else
                    conXL.Open("DSN=TallyODBC64_9000;")
                End If
                recXL = CreateObject("ADODB.Recordset")
                ' 3 is a client-side cursor; the Open arguments 1 and 3 ask for a keyset cursor
                ' with optimistic locking.
                recXL.CursorLocation = 3
                recXL.Open("Select $Name As [Name], $Parent As [Parent], $OpeningBalance As [OpeningBalance], $_ClosingBalance As [ClosingBalance], $CurrencyName As [CurrencyName], $LedgerContact As [ContactPerson], $LedgerPhone As [PhoneNumber], $LedgerMobile As [MobileNumber], $LedgerCountryISDCode As [ISDCode], $CountryName As [Country], $Address As [Address], $Email As [EmailID], $EmailCC As [EmailCC], $Website As [Website] From Ledger Where $_PrimaryGroup = 'Sundry Debtors'", conXL, 1, 3)
            Catch ex As Exception
                ' Any failure while connecting or querying is reported as Tally not being open;
                ' State 1 means the connection is open and must be closed before leaving.
                If conXL IsNot Nothing AndAlso conXL.State = 1 Then conXL.Close()
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try

            GFName = "Debtor Follow-Up"
            Try
                GetCompanyName()
            Catch ex As Exception
            End Try
            ALgReActualFuncName = GFName
            ALgReFirstFld = gReFirstFld
            ALgReSecFld = gReSecFld
            Try
                ActivityLogWrkBkName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
                ActivityLogWrkShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                ActivityLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
            Catch ex As Exception
            End Try
            TCAAT_AddTo_Table(1)

            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveSheet)
            Try
                ' If the rename fails, the sheet keeps Excel's default name, and CurrentSheetName
                ' below records whichever name it ends up with.
                Globals.ThisAddIn.Application.ActiveSheet.Name = ListOfSheetNames("Mst_DebtorFollowUp")
            Catch ex As Exception
            End Try
            CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Try
                Dim QueryTab As Excel.QueryTable = Globals.ThisAddIn.Application.ActiveSheet.QueryTables.Add(recXL, Globals.ThisAddIn.Application.ActiveSheet.Range("A1"))
                QueryTab.Refresh()
            Finally
                conXL.Close()
            End Try
            conXL = Nothing
            ' These captions replace the QueryTable's row 1 in the same order as the SELECT
            ' aliases. The report's pivot fields and its VLOOKUP return columns 5 to 14 depend on
            ' this order.
            Dim Headers As String() = {"Name", "Parent", "OpeningBalance", "ClosingBalance", "CurrencyName", "ContactPerson", "PhoneNumber", "MobileNumber", "ISDCode", "Country", "Address", "EmailID", "EmailCC", "Website"}
            For iCol As Integer = 0 To Headers.Length - 1
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, iCol + 1).Value = Headers(iCol)
            Next
            ' The count includes the header row, so a header plus 25 debtors gives 26, and the
            ' report's pivot source becomes R1C1:R26C14.
            TotRCnt = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            ' Fewer than two rows, or an empty A2, means no debtor came back, so the sheet is left
            ' holding only a message.
            If TotRCnt < 2 OrElse Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing Then
                Globals.ThisAddIn.Application.ActiveSheet.Cells.ClearContents()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "No Records Found"
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Me.Close()
                Exit Sub
            End If

            ' PeriodBalances writes into the active sheet, which is still the one just filled.
            If Rb_Custom_Vch.Checked = True Then
                CustomePeriodShtName = CurrentSheetName
                PeriodBalances()
            End If

            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.Font.Bold = True
            ' C and D hold the opening and closing balances.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("C:D").Style = "Comma"
            Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

            ' A failure while building the report is shown, but the listing sheet stays.
            If Chk_ShowAsReportFormat.Checked = True Then
                Try
                    CreateDebtorFollowUpInReportFormat()
                Catch ex As Exception
                    MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Try
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
        EndProgressBar()
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Puts the ledger-wise trial balance of the chosen period into DGV_Display and replaces the
    ''' OpeningBalance and ClosingBalance of every debtor on the active sheet with its figures
    ''' (debit balances negative, as the ODBC balances are).
    ''' </summary>
    Private Sub PeriodBalances()
        ' Dates are formatted with the invariant culture so month abbreviations are English on any
        ' locale. The TDL additions make the trial balance exploded and ledger-wise, giving one
        ' row per ledger.
        RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Trial Balance</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" &
            "<SVFROMDATE TYPE=""Date"">" & Dtp_StartDate_Vch.Value.ToString("d-MMM-yyyy", Globalization.CultureInfo.InvariantCulture) & "</SVFROMDATE><SVTODATE TYPE=""Date"">" & Dtp_EndDate_Vch.Value.ToString("d-MMM-yyyy", Globalization.CultureInfo.InvariantCulture) & "</SVTODATE>" &
            "<DSPShowOpening>Yes</DSPShowOpening><DSPShowClosing>Yes</DSPShowClosing><DSPShowTrans>Yes</DSPShowTrans><DSPShowAllAccounts>Yes</DSPShowAllAccounts></STATICVARIABLES>" &
            "<TDL><TDLMESSAGE><REPORT NAME=""Trial Balance"" ISMODIFY=""Yes""><ADD> SET: ExplodeFlag :""Yes""</ADD><ADD> SET: IsLedgerWise :""Yes""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
        Dim ResponseString As String = Response_TallyRequest()
        Try
            HttpReplace()
        Catch ex As Exception
        End Try
        ' In Visual Basic an empty string also equals Nothing, so both cases leave the ODBC
        ' balances on the sheet.
        If ResponseString = Nothing Then Exit Sub
        ' Encoded line breaks and quote entities are removed, and character 5 becomes a space,
        ' before the text is parsed.
        ResponseString = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled).Replace(ResponseString, "").Replace(Chr(5), " ")
        Dim XmlDoc1 As New XmlDocument
        ' With no resolver, the document loads without fetching any external resource.
        XmlDoc1.XmlResolver = Nothing
        Try
            XmlDoc1.Load(New StringReader(ResponseString))
        Catch ex As Exception
            ' If parsing the string fails, the document is loaded from test_Db.XML in the WINCER
            ' folder, which is deleted at the end.
            GetNewXMLFile(ResponseString)
            XmlDoc1.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
        End Try
        ' Names and infos are sibling lists paired by position; taking the smaller count keeps
        ' mismatched lists from indexing past the end.
        Dim Names As XmlNodeList = XmlDoc1.SelectNodes("/ENVELOPE/DSPACCNAME/DSPDISPNAME")
        Dim Infos As XmlNodeList = XmlDoc1.SelectNodes("/ENVELOPE/DSPACCINFO")
        DGV_Display.Rows.Clear()
        For i As Integer = 0 To Math.Min(Names.Count, Infos.Count) - 1
            ' The eight paths fill grid columns 3 to 10: opening Dr and Cr, period Dr and its
            ' percentage, period Cr and its percentage, then closing Dr and Cr.
            Dim Cells As String() = {"DSPOPDRAMT/DSPOPDRAMTA", "DSPOPCRAMT/DSPOPCRAMTA", "DSPDRAMT/DSPDRAMTA", "DSPDRAMT/DSPPERC", "DSPCRAMT/DSPCRAMTA", "DSPCRAMT/DSPPERC", "DSPCLDRAMT/DSPCLDRAMTA", "DSPCLCRAMT/DSPCLCRAMTA"}
            DGV_Display.Rows.Add()
            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = Names(i).InnerText
            For c As Integer = 0 To Cells.Length - 1
                Dim Node As XmlNode = Infos(i).SelectSingleNode(Cells(c))
                ' Minus signs are stripped so every amount is positive; the sign is rebuilt by the
                ' subtraction below.
                If Node IsNot Nothing Then DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(c + 3).Value = Node.InnerText.Replace("-", "")
            Next
        Next
        ' A ledger absent from the trial balance keeps its ODBC balances, and the first grid row
        ' with an equal name wins.
        For r As Integer = 2 To TotRCnt
            ' Appending "" turns an empty cell into an empty string instead of Nothing.
            Dim LedgerName As String = CStr(Globals.ThisAddIn.Application.ActiveSheet.Cells(r, 1).Value & "")
            For Each Row As DataGridViewRow In DGV_Display.Rows
                If CStr(Row.Cells(0).Value) = LedgerName Then
                    ' Credit minus debit makes debit balances negative: an opening Dr of 500 with
                    ' an empty Cr gives 0 − 500 = −500.
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(r, 3).Value = Val(Row.Cells(4).Value & "") - Val(Row.Cells(3).Value & "")
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(r, 4).Value = Val(Row.Cells(10).Value & "") - Val(Row.Cells(9).Value & "")
                    Exit For
                End If
            Next
        Next
        Try
            ' The fallback file is removed whether or not it was used, and a failed delete is
            ' ignored.
            If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
            End If
        Catch ex As Exception
        End Try
    End Sub

End Class
