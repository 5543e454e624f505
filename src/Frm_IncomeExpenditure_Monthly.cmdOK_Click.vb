' Checks the form's choices, then labels each ledger Income or Expenditure from the group and
' ledger lists read over ODBC. For each ticked ledger of a wanted kind, it sends an XML export
' request and pairs the periods in the reply with their net amounts. All ledgers share one month
' list, in first-seen order, and it sets the order of the written months in both layouts. Screen
' updating and alerts go off before the work starts, and both the success path and the Catch turn
' them back on.
Imports System.Data.Odbc
Imports System.IO
Imports System.Xml

Partial Public Class Frm_IncomeExpenditure_Monthly
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes the month-by-month movement of the chosen ledgers that are income or expenditure
    ''' (ticked boxes) to a new IE_Monthly sheet: one row per ledger with a column per month
    ''' (Column-Wise) or one row per ledger and month (Row-Wise). Each ledger's months come from
    ''' the Ledger Monthly Summary report, as on the monthly summaries form.
    ''' </summary>
    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        ' The ledger list follows the radio buttons. Chk_SelectLedger is the default, and
        ' Containing is tested last, so it wins if both it and Group report checked.
        Dim Selected As CheckedListBox = Chk_SelectLedger
        If Rb_Group.Checked = True Then Selected = Chk_Grpledger
        If Rb_Containing.Checked = True Then Selected = Chk_Containing
        If Selected.CheckedItems.Count = 0 Then
            MessageBox.Show("Please select at least one ledger.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        ' At least one kind must be ticked, or every ledger would be skipped later.
        If Chk_Income.Checked = False And Chk_Expenditure.Checked = False Then
            MessageBox.Show("Please select Income or Expenditure.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        ' Only the dates are compared, so a one-day period passes this check.
        If Ext_StrDate.Value.Date > Ext_EndDate.Value.Date Then
            MessageBox.Show("Check the Start and End Period Dates.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        STartProgressBar()
        Try
            ' A ledger is income when its primary group is a revenue group of credit nature, and
            ' expenditure when that group is of debit nature (IsDeemedPositive).
            Dim Kind As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            ' IntPtr.Size is 4 in a 32-bit process, which selects the 32-bit DSN. Otherwise the
            ' 64-bit DSN is used.
            Using Connection As New OdbcConnection(If(IntPtr.Size = 4, "DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}", "DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}"))
                Connection.Open()
                Dim Groups As New DataTable(), Ledgers As New DataTable()
                ' The columns are read by position later (0 = name, 1 = revenue flag, 2 = deemed
                ' positive), so the order of the Select list matters.
                Call New OdbcDataAdapter("Select $Name, $IsRevenue, $IsDeemedPositive from Groups", Connection).Fill(Groups)
                Call New OdbcDataAdapter("Select $Name, $_PrimaryGroup from ListofAllLedgers", Connection).Fill(Ledgers)
                Dim Nature As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
                For Each g As DataRow In Groups.Rows
                    ' Only groups flagged as revenue enter Nature, and the test ignores case. If a
                    ' group name appears twice, the later row wins.
                    If LCase(g(1).ToString()) = "yes" Then Nature(g(0).ToString()) = If(LCase(g(2).ToString()) = "yes", "Expenditure", "Income")
                Next
                For Each l As DataRow In Ledgers.Rows
                    ' A ledger whose primary group is not a revenue group never enters Kind. It is
                    ' therefore skipped below even if it is ticked.
                    If Nature.ContainsKey(l(1).ToString()) Then Kind(l(0).ToString()) = Nature(l(1).ToString())
                Next
            End Using
            Try
                ' Any error from HttpReplace is ignored, here and after each request.
                HttpReplace()
            Catch ex As Exception
            End Try

            ' Months gathers every period text in the order first seen. For example, if ledger A
            ' returns Apr and May and ledger B returns May and Jun, Months is Apr, May, Jun.
            Dim Months As New List(Of String)
            Dim Lines As New List(Of Object())
            For Each Item As Object In Selected.CheckedItems
                Dim LedgerName As String = Item.ToString()
                If Not Kind.ContainsKey(LedgerName) Then Continue For
                ' A ledger is skipped when its kind is not ticked.
                If Kind(LedgerName) = "Income" And Chk_Income.Checked = False Then Continue For
                If Kind(LedgerName) = "Expenditure" And Chk_Expenditure.Checked = False Then Continue For
                ' The dates are sent day first and unpadded. The ledger name is XML-escaped, so
                ' characters such as & or < in a name keep the request well formed.
                RequestXML = "<ENVELOPE><HEADER><TALLYREQUEST>Export Data</TALLYREQUEST></HEADER><BODY><EXPORTDATA><REQUESTDESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><DSPSHOWOPENING>NO</DSPSHOWOPENING><DSPSHOWNETT>YES</DSPSHOWNETT><DSPSHOWTRANS>YES</DSPSHOWTRANS><SVPERIODICITY>Month</SVPERIODICITY><DSPSHOWMONTHLY>Yes</DSPSHOWMONTHLY><DSPSHOWALLACCOUNTS>Yes</DSPSHOWALLACCOUNTS>" &
                    "<SVFROMDATE TYPE=""Date"">""" & Ext_StrDate.Value.Day & "/" & Ext_StrDate.Value.Month & "/" & Ext_StrDate.Value.Year & """</SVFROMDATE><SVTODATE TYPE=""Date"">""" & Ext_EndDate.Value.Day & "/" & Ext_EndDate.Value.Month & "/" & Ext_EndDate.Value.Year & """</SVTODATE>" &
                    "<LEDGERNAME>" & Security.SecurityElement.Escape(LedgerName) & "</LEDGERNAME></STATICVARIABLES><REPORTNAME>Ledger Monthly Summary</REPORTNAME></REQUESTDESC></EXPORTDATA></BODY></ENVELOPE>"
                ' The request is also kept in gReSecFld, which feeds ALgReSecFld later. The
                ' activity log therefore holds the last ledger's request.
                gReSecFld = RequestXML
                Dim Response As String = Response_TallyRequest()
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
                ' For a String, "= Nothing" is also true for "", so an empty reply skips the
                ' ledger as well.
                If Response = Nothing Then Continue For
                Dim XD As New XmlDocument()
                Try
                    XD.Load(New StringReader(Response))
                Catch ex As Exception
                    ' If the reply cannot be parsed as it is, it goes through GetNewXMLFile and is
                    ' read from test_Db.XML instead. The cleanup near the end deletes that file.
                    GetNewXMLFile(Response)
                    XD.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try
                ' Periods and net amounts are separate lists paired by position. The net amount
                ' is credit positive, so income shows as it stands and expenditure is turned round.
                Dim Periods = XD.DocumentElement.SelectNodes("/ENVELOPE/DSPPERIOD")
                Dim Nett = XD.DocumentElement.SelectNodes("/ENVELOPE/DSPACCINFO/DSPNETTAMT/DSPNETTAMTA")
                Dim Amounts As New Dictionary(Of String, Decimal)
                ' Periods and amounts are paired by index up to the shorter list, so any unmatched
                ' entries are dropped.
                For p As Integer = 0 To Math.Min(Periods.Count, Nett.Count) - 1
                    Dim Amount As Decimal = 0
                    ' If the text fails to parse, TryParse leaves Amount at 0. With
                    ' NumberStyles.Any and the invariant culture, "1,234.50" gives 1234.5 and
                    ' "(100)" gives -100.
                    Decimal.TryParse(Nett(p).InnerText, Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, Amount)
                    ' For example, an expenditure net amount of -500 is written as 500.
                    If Kind(LedgerName) = "Expenditure" Then Amount = -Amount
                    ' If a period text repeats within one ledger, the later amount replaces the
                    ' earlier one.
                    Amounts(Periods(p).InnerText) = Amount
                    If Not Months.Contains(Periods(p).InnerText) Then Months.Add(Periods(p).InnerText)
                Next
                ' Each line holds the name, the kind and the amounts by period. Both layouts read
                ' these back by index 0, 1 and 2.
                Lines.Add(New Object() {LedgerName, Kind(LedgerName), Amounts})
            Next

            ' GFName is both the sheet-name key and the function name logged below.
            GFName = "IE_Monthly"
            Try
                GetCompanyName()
            Catch ex As Exception
            End Try
            ALgReActualFuncName = GFName
            ALgReFirstFld = gReFirstFld
            ALgReSecFld = gReSecFld
            Try
                ' If no workbook or sheet is active, these names keep their earlier values.
                ActivityLogWrkBkName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
                ActivityLogWrkShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                ActivityLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
            Catch ex As Exception
            End Try
            TCAAT_AddTo_Table(1)

            ' The new sheet goes after the active one and becomes active.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Try
                ' If the name is rejected, the current millisecond (0 to 999) is appended and the
                ' rename is tried again.
                Globals.ThisAddIn.Application.ActiveSheet.Name = ListOfSheetNames(GFName)
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = String.Concat(ListOfSheetNames(GFName), Now().Millisecond)
            End Try
            Dim Sheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            ' When no ledger qualified, the sheet holds only this message and skips the header
            ' formatting below.
            If Lines.Count = 0 Then
                Sheet.Cells(1, 1).Value = "No Records Found"
            ElseIf Rb_Row_Wise.Checked = True Then
                Dim Headers() As String = {"Ledger_Name", "Type", "Month", "Amount"}
                For c As Integer = 0 To Headers.Length - 1
                    Sheet.Cells(1, c + 1).Value = Headers(c)
                Next
                Dim r As Integer = 2
                For Each Line In Lines
                    Dim Amounts = CType(Line(2), Dictionary(Of String, Decimal))
                    For Each Period As String In Months
                        If Not Amounts.ContainsKey(Period) Then Continue For
                        Sheet.Cells(r, 1).Value = Line(0)
                        Sheet.Cells(r, 2).Value = Line(1)
                        Sheet.Cells(r, 3).Value = Period
                        Sheet.Cells(r, 4).Value = Amounts(Period)
                        r += 1
                    Next
                Next
            Else
                ' Column-Wise puts the months from column C onward. A ledger's cell stays blank
                ' for any month it lacks.
                Sheet.Cells(1, 1).Value = "Ledger_Name"
                Sheet.Cells(1, 2).Value = "Type"
                For m As Integer = 0 To Months.Count - 1
                    Sheet.Cells(1, m + 3).Value = Months(m)
                Next
                For i As Integer = 0 To Lines.Count - 1
                    Dim Amounts = CType(Lines(i)(2), Dictionary(Of String, Decimal))
                    Sheet.Cells(i + 2, 1).Value = Lines(i)(0)
                    Sheet.Cells(i + 2, 2).Value = Lines(i)(1)
                    For m As Integer = 0 To Months.Count - 1
                        If Amounts.ContainsKey(Months(m)) Then Sheet.Cells(i + 2, m + 3).Value = Amounts(Months(m))
                    Next
                Next
            End If
            If Lines.Count <> 0 Then
                Sheet.Range("A1").EntireRow.Font.Bold = True
                Sheet.Tab.ColorIndex = 33
                ' Selecting row 2 before FreezePanes fixes row 1 in place as the header.
                Sheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True
                Try
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    ' AutoFilter covers the region around A1. If it fails, the sheet is kept
                    ' without filters.
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                Catch ex As Exception
                End Try
            End If
            Sheet.Columns.AutoFit()
            Sheet.Cells(1, 1).Select()
            Try
                ' This removes the fallback file if one was written. Any error while deleting is
                ' ignored.
                If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") = True Then
                    IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try
            EndProgressBar()
        Catch ex As Exception
            ' Whatever error occurred, the same message is shown and the form stays open for
            ' another try.
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try
        ' The form closes only after a successful run.
        Me.Close()
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
End Class
